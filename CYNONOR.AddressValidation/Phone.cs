using System.Text.RegularExpressions;
using System;
using System.Linq;
using CYNONOR.AddressValidation.Base;

namespace CYNONOR.AddressValidation;

/// <summary>
/// A class to represent individual Phone parts and its validation
/// </summary>
[Serializable]
public class Phone
{
    private PHONEOBJECTLib.PhoneCheck _melissaPhone = null;

    private string _areaCode = string.Empty;
    public string AreaCode
    {
        get { return _areaCode; }
    }

    private string _prefix = string.Empty;
    public string Prefix
    {
        get { return _prefix; }
    }

    private string _suffix = string.Empty;
    public string Suffix
    {
        get { return _suffix; }
    }

    private string _extension = string.Empty;
    public string Extension
    {
        get { return _extension; }
    }

    private string _postalCode;

    private string _phoneOriginal;

    private bool _valid;
    public bool IsValid
    {
        get { return _valid; }
    }

    private bool _corrected;
    public bool Corrected
    {
        get { return _corrected; }
    }

    /// <summary>
    /// Return a formatted string in the form NNN-NNN-NNNN [xExt] 
    /// </summary>
    /// <returns>String</returns>
    public string FormattedPhone
    {
        get
        {
            string result = string.Empty;

            //only build the string if valid, return
            //the original otherwise
            if (_valid)
            {
                if (_areaCode.Length > 0)
                    result = _areaCode + "-";

                if (_prefix.Length > 0 || _suffix.Length > 0)
                    result = result + _prefix + "-" + _suffix;

                if (_extension.Length > 0)
                    result = result + " x" + _extension;
            }
            else
            {
                result = _phoneOriginal;
            }

            return result;
        }
    }

    /// <summary>
    /// Parse a PhoneNumber and Validate it with the Melissa COM object
    /// </summary>
    /// <param name="PhoneNumber">The raw phone number to parse</param>
    public Phone(string PhoneNumber)
    {
        _phoneOriginal = PhoneNumber;
        ValidatePhone(PhoneNumber, "");
    }

    /// <summary>
    /// Parse a PhoneNumber and optionally Validate it with a Melissa COM object
    /// </summary>
    /// <param name="PhoneNumber">Raw Phone String</param>
    /// <param name="PostalCode">Use zipcode to correct phone</param>
    /// <param name="Validate">Optionally Validate using the Melissa object</param>
    public Phone(string PhoneNumber, string PostalCode, bool Validate)
    {
        _phoneOriginal = PhoneNumber;
        _postalCode = PostalCode;

        if (Validate)
            ValidatePhone(PhoneNumber, PostalCode);
        else
            ParsePhone(PhoneNumber);
    }

    /// <summary>
    /// Generically remove any punctuation from string
    /// </summary>
    /// <param name="PhoneNumber">The raw phone number</param>
    /// <returns>The "clean" phone number</returns>
    private string CleanPhone(string PhoneNumber)
    {
        Regex regCleanPhone
            = new Regex(@"[\(\)\s-x\D]", RegexOptions.Compiled | RegexOptions.IgnoreCase);

        return regCleanPhone.Replace(PhoneNumber, "");
    }

    /// <summary>
    /// Parse a phone number into its parts without validating it
    /// </summary>
    /// <param name="PhoneNumber"></param>
    private void ParsePhone(string PhoneNumber)
    {
        // Runs on digits only after CleanPhone, so the area code and extension are separated by
        // position alone; 12 digits parse as 555/123/4567 with extension 89.
        Regex regParsePhone = new Regex(@"\(?(?<AreaCode>\d{3})?\)?\s*-?\s*(?<Prefix>\d{3})(?:-|\s*)(?<Suffix>\d{4})\s*x?(?<Extension>\d+)?",
            RegexOptions.Compiled | RegexOptions.IgnoreCase);

        PhoneNumber = this.CleanPhone(PhoneNumber);
        MatchCollection phoneMatches = regParsePhone.Matches(PhoneNumber);

        if (phoneMatches.Count > 0)
        {
            _areaCode = phoneMatches[0].Groups["AreaCode"].ToString();
            _prefix = phoneMatches[0].Groups["Prefix"].ToString();
            _suffix = phoneMatches[0].Groups["Suffix"].ToString();
            _extension = phoneMatches[0].Groups["Extension"].ToString();

            _valid = true;
        }
        else
        {
            _areaCode = string.Empty;
            _prefix = string.Empty;
            _suffix = string.Empty;
            _extension = string.Empty;

            // Nothing matches, so FormattedPhone gives the original text.
            _valid = false;
        }
    }

    /// <summary>
    /// Validate a Phone Number using the Melissa COM object
    /// </summary>
    /// <param name="PhoneNumber">The raw input phone number</param>
    public void ValidatePhone(string PhoneNumber, string PostalCode)
    {
        PhoneNumber = this.CleanPhone(PhoneNumber);

        if (PhoneNumber.Length > 0)
        {
            // Must run before Lookup because the COM object is created lazily here.
            PhoneInitialize();

            _valid = ( _melissaPhone.Lookup(PhoneNumber,"") == 1);                       

            if (_valid)
            {
                _areaCode = _melissaPhone.AreaCode;
            }
            else if (PostalCode.Length > 0)
            {
                _valid = (_melissaPhone.CorrectAreaCode(PhoneNumber,PostalCode) == 1);

                if (_valid)
                {
                    _corrected = true;
                    _areaCode = _melissaPhone.NewAreaCode;
                }
            }

            if (_valid)
            {
                _prefix = _melissaPhone.Prefix;
                _suffix = _melissaPhone.Suffix;
                // Removes spaces and lowercase letters from the extension; uppercase letters are
                // left as they are.
                _extension = Regex.Replace(_melissaPhone.Extension, @"[\sa-z]*", "");
            }
            else
            {
                // When validation fails, the parse fallback sets _valid back to true if the digits
                // parse.
                ParsePhone(PhoneNumber);
            }

            // Drops the reference so the next call creates and initializes the COM object again.
            _melissaPhone = null;
        }
        else
        {
            _valid = false;
        }
    }

    /// <summary>
    /// Initialize the Melissa phone object from the configured path and license
    /// </summary>
    private void PhoneInitialize()
    {
        // Settings are read on every call, even when the object already exists.
        string melissaPath = AddressValidationConfig.GetSetting("MelissaPhoneFilesPath");
        string melissaKey = AddressValidationConfig.GetSetting("MelissaPhoneLicense");

        if (_melissaPhone == null)
        {
            try
            {
                _melissaPhone = new PHONEOBJECTLib.PhoneCheckClass();
                _melissaPhone.SetLicenseString(melissaKey);

                if (_melissaPhone.Initialize(melissaPath)
                    != PHONEOBJECTLib.DataBaseErr_t.NO_ERROR)
                {
                    throw new ApplicationException(
                        "Error initializing Melissa PhoneObject: "
                        + _melissaPhone.GetInitializeErrorString());
                }
            }
            catch (Exception ex)
            {
                // Also wraps the ApplicationException thrown just above, so the message repeats
                // its prefix.
                throw new ApplicationException(
                    "Error initializing Melissa PhoneObject: " + ex.ToString(), ex);
            }
        }
    }

    public override string ToString()
    {
        // Joins digits with no separators; an unvalidated, unmatched number gives an empty string.
        return this._areaCode + this._prefix + this._suffix + this._extension;
    }

}
