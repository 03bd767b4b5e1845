// Stand-in for the Melissa Data COM interop types of ADDRESSOBJECTLib (Address Object: AddressCheck,
// Parse, StreetData, ZipCodeData), as tlbimp would make them; vendor Windows COM servers are not
// available. Only the members that CYNONOR.AddressValidation calls are declared. Each class that
// callers create (XClass) is a [ComImport, CoClass] interface, so that `new XClass()` compiles
// without repeating members; it has the IID of its default interface, and the class bearing the
// CLSID is XCoClass.
using System;
using System.Runtime.InteropServices;

namespace ADDRESSOBJECTLib
{
    public enum AddressObjectErrorCodes
    {
        SUCCESS = 0,
        AOTPError_Success = 0,
        InitializeOk = 0
    }

    /// <summary>
    /// A COM DATE. tlbimp gives DATE as System.DateTime, which Mono's COM interop refuses (it has
    /// no StructLayout); this passes as the DATE's double and converts to and from DateTime, so
    /// callers keep their DateTime.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct OleDate
    {
        private double _value;
        public static implicit operator DateTime(OleDate Date) => DateTime.FromOADate(Date._value);
        public static implicit operator OleDate(DateTime Date) => new OleDate { _value = Date.ToOADate() };
        public string ToShortDateString() => ((DateTime)this).ToShortDateString();
    }

    [ComImport, Guid("8E5E3377-E4FC-5042-AFEB-4247FF70888C"), InterfaceType(ComInterfaceType.InterfaceIsDual)]
    public interface IAddressCheck
    {
        void SetPathToUSFiles(string Path);
        void SetPathToRBDIFiles(string Path);
        void SetPathToDPVFiles(string Path);
        AddressObjectErrorCodes InitializeDataFiles();
        string GetInitializeErrorString();
        OleDate GetLicenseExpirationDate();
        OleDate GetUSExpirationDate();
        string GetBuildNumber();
        OleDate GetDatabaseDate();
        void ClearProperties();
        int VerifyAddress();
        string Address { get; set; }
        string City { get; set; }
        string State { get; set; }
        string Zip { get; set; }
        string CountryCode { get; set; }
        string Suite { get; }
        string ParsedAddressRange { get; }
        string ParsedPreDirection { get; }
        string ParsedStreetName { get; }
        string ParsedSuffix { get; }
        string ParsedPostDirection { get; }
        string ParsedSuiteName { get; }
        string ParsedSuiteRange { get; }
        string Plus4 { get; }
        string DeliveryPointCode { get; }
        string DeliveryPointCheckDigit { get; }
        string AddressTypeCode { get; }
        string CarrierRoute { get; }
        string CountyFips { get; }
        string CMRA { get; }
        string RBDI { get; }
        string StatusCode { get; }
        string ErrorCode { get; }
        string ErrorString { get; }
        string DPVFootnotes { get; }
    }

    [ComImport, Guid("8E5E3377-E4FC-5042-AFEB-4247FF70888C"), CoClass(typeof(AddressCheckCoClass))]
    public interface AddressCheckClass : IAddressCheck
    {
    }

    /// <summary>
    /// This class is empty and implements no interface, as are ParseCoClass, StreetDataCoClass and
    /// ZipCodeDataCoClass below. A class made by tlbimp implements its default interface and
    /// redeclares that interface's members. Here, callers reach the members only through the
    /// AddressCheckClass interface. Its `new` creates the COM object for this class's GUID.
    /// </summary>
    [ComImport, Guid("A6800B5B-0392-5981-9C1A-225975F90B92"), ClassInterface(ClassInterfaceType.None)]
    public class AddressCheckCoClass
    {
    }

    [ComImport, Guid("39B609D0-2F9C-5E97-AB01-72C139FC4887"), InterfaceType(ComInterfaceType.InterfaceIsDual)]
    public interface IParse
    {
        AddressObjectErrorCodes Initialize(string DataPath);
        int Parse(string Address);
        int ParseCanadian(string Address);
        int LastLineParse(string LastLine);
        string StreetName { get; }
        string Range { get; }
        string PreDirection { get; }
        string PostDirection { get; }
        string Suffix { get; }
        string SuiteName { get; }
        string SuiteNumber { get; }
        string City { get; }
        string State { get; }
        string Zip { get; }
        string Plus4 { get; }
    }

    [ComImport, Guid("39B609D0-2F9C-5E97-AB01-72C139FC4887"), CoClass(typeof(ParseCoClass))]
    public interface ParseClass : IParse
    {
    }

    [ComImport, Guid("F3393689-37B7-5722-99C9-8F71F93EFF5D"), ClassInterface(ClassInterfaceType.None)]
    public class ParseCoClass
    {
    }

    [ComImport, Guid("711590AF-B569-5651-B6EB-83C7239DA4FA"), InterfaceType(ComInterfaceType.InterfaceIsDual)]
    public interface IStreetData
    {
        AddressObjectErrorCodes Initialize(string DataPath, string IndexPath, string Reserved);
        string GetInitializeErrorString();
        int FindStreet(string StreetName, string Zip, bool Exact);
        int FindStreetNext();
        string AddressType { get; }
        string CarrierRoute { get; }
        string Company { get; }
        string CountyFips { get; }
        string Plus4High { get; }
        string Plus4Low { get; }
        string PreDirection { get; }
        string PostDirection { get; }
        string PrimaryRangeHigh { get; }
        string PrimaryRangeLow { get; }
        string PrimaryRangeOddEven { get; }
        string StreetName { get; }
        string Suffix { get; }
        string SuiteName { get; }
        string SuiteRangeHigh { get; }
        string SuiteRangeLow { get; }
        string SuiteRangeOddEven { get; }
        string Zip { get; }
    }

    [ComImport, Guid("711590AF-B569-5651-B6EB-83C7239DA4FA"), CoClass(typeof(StreetDataCoClass))]
    public interface StreetDataClass : IStreetData
    {
    }

    [ComImport, Guid("E3AF8AA9-8B14-57E4-AA42-5B59F9892978"), ClassInterface(ClassInterfaceType.None)]
    public class StreetDataCoClass
    {
    }

    [ComImport, Guid("40DFA898-F4B7-5102-A5F6-79778225F771"), InterfaceType(ComInterfaceType.InterfaceIsDual)]
    public interface IZipCodeData
    {
        void SetLicenseString(string License);
        AddressObjectErrorCodes Initialize(string DataPath, string IndexPath, string Reserved);
        string GetInitializeErrorString();
        string GetBuildNumber();
        OleDate GetDatabaseDate();
        int FindZip(string Zip, int Mode);
        int FindZipNext();
        string AreaCode { get; }
        string Automation { get; }
        string City { get; }
        string CityAbbreviation { get; }
        string CountyFips { get; }
        string CountyName { get; }
        string FacilityCode { get; }
        string FinanceNumber { get; }
        string Msa { get; }
        string Pmsa { get; }
        string State { get; }
        string TimeZone { get; }
        string TimeZoneCode { get; }
        string ZipType { get; }
    }

    [ComImport, Guid("40DFA898-F4B7-5102-A5F6-79778225F771"), CoClass(typeof(ZipCodeDataCoClass))]
    public interface ZipCodeDataClass : IZipCodeData
    {
    }

    [ComImport, Guid("27175E3B-323B-5EC5-9D11-C28A39983ACB"), ClassInterface(ClassInterfaceType.None)]
    public class ZipCodeDataCoClass
    {
    }
}
