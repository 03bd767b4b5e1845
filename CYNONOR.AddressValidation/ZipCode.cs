namespace CYNONOR.AddressValidation;

/// <summary>
/// One postal data record for a ZIP code, as MelissaZip reads it; the names match PostalCodeResult
/// so that AutoMapper copies every field.
/// </summary>
public class ZipCode
{
    public string AreaCode { get; set; }
    public string Automation { get; set; }
    public string City { get; set; }
    public string CityAbbreviation { get; set; }
    public string CountyFips { get; set; }
    public string CountyName { get; set; }
    public string FacilityCode { get; set; }
    public string FinanceNumber { get; set; }
    public string Msa { get; set; }
    public string Pmsa { get; set; }
    public string State { get; set; }
    public string TimeZone { get; set; }
    public string TimeZoneCode { get; set; }
    public string ZipType { get; set; }
}
