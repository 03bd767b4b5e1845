// Stand-in for the Melissa Data COM interop types of PHONEOBJECTLib (Phone Object: PhoneCheck), as
// tlbimp would make them; vendor Windows COM servers are not available. Only the members that
// CYNONOR.AddressValidation calls are declared. PhoneCheckClass is a [ComImport, CoClass]
// interface, so that `new PhoneCheckClass()` compiles without repeating members; the class bearing
// the CLSID is PhoneCheckCoClass.
using System.Runtime.InteropServices;

namespace PHONEOBJECTLib
{
    public enum DataBaseErr_t
    {
        NO_ERROR = 0
    }

    [ComImport, Guid("A34F0A93-6CCC-5151-86AF-6CEAA92042A9"), InterfaceType(ComInterfaceType.InterfaceIsDual)]
    public interface PhoneCheck
    {
        void SetLicenseString(string License);
        DataBaseErr_t Initialize(string DataPath);
        string GetInitializeErrorString();
        int Lookup(string Phone, string Zip);
        int CorrectAreaCode(string Phone, string Zip);
        string AreaCode { get; }
        string NewAreaCode { get; }
        string Prefix { get; }
        string Suffix { get; }
        string Extension { get; }
    }

    [ComImport, Guid("A34F0A93-6CCC-5151-86AF-6CEAA92042A9"), CoClass(typeof(PhoneCheckCoClass))]
    public interface PhoneCheckClass : PhoneCheck
    {
    }

    [ComImport, Guid("8EC61C69-2CD4-5F0F-B141-11260220CBF9"), ClassInterface(ClassInterfaceType.None)]
    public class PhoneCheckCoClass
    {
    }
}
