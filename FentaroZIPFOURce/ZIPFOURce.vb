' Wraps the native ZIPFOURce.dll for .NET callers. The constructor loads the DLL from the folder
' stored in the registry and fills a default list-options record. Open hands the DLL an
' authorization record and a status record, GetStatus refreshes that status, and Close ends the
' session and frees the module. The status record carries 19 message pointers: InitEncoderStatus
' allocates their unmanaged buffers before each Open, FreePointers releases them, and after a
' non-error call SetEncoderStatusResults copies their text into managed fields, so the read-only
' properties keep working once the buffers are gone. Open, Close and GetStatus map return codes
' through SetStatusAndRaiseException, while the list methods map their own codes and free their
' temporary HGlobal blocks in Finally blocks.
Imports System.Runtime.InteropServices
Imports System.Text
Imports Microsoft.Win32
''' <summary>
''' Each instance owns one module handle, one TEncoderStatus whose pointer fields reference HGlobal
''' buffers, and one TEncodingOptions value. StartNcoaList changes that options value in place and
''' reuses it, so values set by one StartNcoaList call are still present on the next.
''' </summary>
<System.CLSCompliant(True)> Public Class ZIPFOURce
    'IMPORTANT: Any change to the TEncodingInformation Record Structure in ZIPFOURce.pas
    '           must be reflected here in this TEncodingInformation Structure
    ''' <summary>
    ''' Class holding information regarding what optional products are authorized for a TZIPFOURce object.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Public Structure TEncoderInformation
        ''' <summary>
        ''' <c>0: Not Authorized</c>
        ''' <c>1: Authorized</c>
        ''' </summary>
        Public LOT As Byte
        ''' <summary>
        ''' Pack:=1 on the structure removes all padding, so each Byte sits at the offset the DLL's
        ''' record gives it. The two reserved bytes keep LATLON at offset 3, so they must stay even
        ''' though nothing reads them.
        ''' </summary>
        Private Reserved1 As Byte
        Private Reserved2 As Byte
        Public LATLON As Byte
        Public EWS As Byte
        Public DPV As Byte
        Public RDI As Byte
        Public LACSLink As Byte
        Public SuiteLink As Byte
#Disable Warning IDE1006 ' Naming Styles
        ''' <summary>
        ''' The SetDefaults constructor leaves NcoaLink at 0 in both branches, so a caller who wants
        ''' it must set it after construction.
        ''' </summary>
        Public NcoaLink As Byte
#Enable Warning IDE1006 ' Naming Styles
        ''' <summary>
        ''' SizeConst makes the marshaler copy exactly 96 bytes for this array. Whatever length the
        ''' managed array has, the record length is fixed by this attribute, not by ReDim.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=96, ArraySubType:=UnmanagedType.AsAny)>
        Private Reserved5() As Byte
        ''' <summary>
        ''' Both branches write all ten flag bytes, and ReDim Reserved5(95) creates the 96 elements
        ''' (indexes 0 to 95) that SizeConst expects. The parameterless default, which the class
        ''' constructor uses, leaves Reserved5 Nothing and every flag at 0.
        ''' </summary>
        Public Sub New(ByVal SetDefaults As Boolean)
            ReDim Reserved5(95)
            ' True turns on every product flag except NcoaLink. False zeroes everything, which
            ' gives the same flags as the parameterless default.
            If SetDefaults = True Then
                LOT = 1
                Reserved1 = 0
                Reserved2 = 0
                LATLON = 1
                EWS = 1
                DPV = 1
                RDI = 1
                LACSLink = 1
                SuiteLink = 1
                NcoaLink = 0
            Else
                LOT = 0
                Reserved1 = 0
                Reserved2 = 0
                LATLON = 0
                EWS = 0
                DPV = 0
                RDI = 0
                LACSLink = 0
                SuiteLink = 0
                NcoaLink = 0
            End If
        End Sub
    End Structure 'TEncoderInformation
    ''' <summary>
    ''' Field order and Pack:=1 define the byte layout shared with the DLL, so inserting, removing
    ''' or reordering a field, or changing a SizeConst, shifts every field after it.
    ''' UnmanagedType.I1 marshals each Boolean as one byte instead of the four-byte default, and
    ''' each IntPtr message field is paired with an Integer size.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure TEncoderStatus
        <MarshalAs(UnmanagedType.I1)>
        Public Active As Boolean
        ''' <summary>
        ''' Points to an HGlobal buffer that the DLL writes a message into. InitEncoderStatus
        ''' allocates it and FreePointers releases it, and it is Zero in a freshly constructed
        ''' value.
        ''' </summary>
        Public ActiveMessage As IntPtr

        ''' <summary>
        ''' The constructor sets this and the other message sizes to MAXMSGLEN (60). Each size is
        ''' the capacity of the buffer named just before it.
        ''' </summary>
        Public ActiveMessageSize As Integer

        ''' <summary>
        ''' Fixed-width ASCII date text that the Date properties decode and parse. The constructor
        ''' does not allocate these arrays, so they stay Nothing until a DLL call has marshaled the
        ''' record back.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10, ArraySubType:=UnmanagedType.AsAny)>
        Public ZIP4Date() As Byte
        Public DaysRemaining As Integer
        <MarshalAs(UnmanagedType.I1)>
        Public AMSAPILoaded As Boolean
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)>
        Public AMSAPIVersion() As Byte
        <MarshalAs(UnmanagedType.I1)>
        Public ZIP4Open As Boolean
        Public ZIP4OpenMessage As IntPtr
        Public ZIP4OpenMessageSize As Integer
        <MarshalAs(UnmanagedType.I1)>
        Public ZIP4Installed As Boolean
        Public ZIP4InstalledMessage As IntPtr
        Public ZIP4InstalledMessageSize As Integer
        <MarshalAs(UnmanagedType.I1)>
        Public CountyNamesAvailable As Boolean
        Public CountyNamesMessage As IntPtr
        Public CountyNamesMessageSize As Integer
        <MarshalAs(UnmanagedType.I1)>
        Public ELOTOpen As Boolean
        Public ELOTOpenMessage As IntPtr
        Public ELOTOpenMessageSize As Integer
        <MarshalAs(UnmanagedType.I1)>
        Public ELOTInstalled As Boolean
        Public ELOTInstalledMessage As IntPtr
        Public ELOTInstalledMessageSize As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15, ArraySubType:=UnmanagedType.AsAny)>
        Public ELOTFileVersions() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10, ArraySubType:=UnmanagedType.AsAny)>
        Public ELOTDate() As Byte
        <MarshalAs(UnmanagedType.I1)>
        Public EWSInstalled As Boolean
        <MarshalAs(UnmanagedType.I1)>
        Public EWSOpen As Boolean
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10, ArraySubType:=UnmanagedType.AsAny)>
        Public EWSDate() As Byte
#Disable Warning IDE1006 ' Naming Styles
        <MarshalAs(UnmanagedType.I1)>
        Public DPVInstalled As Boolean
#Enable Warning IDE1006 ' Naming Styles
        <MarshalAs(UnmanagedType.I1)>
        Public DPVOpen As Boolean
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10, ArraySubType:=UnmanagedType.AsAny)>
        Public DPVDate() As Byte
        <MarshalAs(UnmanagedType.I1)>
        Public LatLonOpen As Boolean
        Public LatLonOpenMessage As IntPtr
        Public LatLonOpenMessageSize As Integer
        <MarshalAs(UnmanagedType.I1)>
        Public LatLonInstalled As Boolean
        Public LatLonInstalledMessage As IntPtr
        Public LatLonInstalledMessageSize As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15, ArraySubType:=UnmanagedType.AsAny)>
        Public LatLonFileVersions() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10, ArraySubType:=UnmanagedType.AsAny)>
        Public LatLonDate() As Byte
        <MarshalAs(UnmanagedType.I1)>
        Public CountryLookupAvailable As Boolean
        Public CountryLookupMessage As IntPtr
        Public CountryLookupMessageSize As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15, ArraySubType:=UnmanagedType.AsAny)>
        Public CountryLookupFileVersions() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10, ArraySubType:=UnmanagedType.AsAny)>
        Public CountryLookupDate() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15, ArraySubType:=UnmanagedType.AsAny)>
        Public ZIPFOURceVersion() As Byte
        <MarshalAs(UnmanagedType.I1)>
        Public RDIOpen As Boolean
        <MarshalAs(UnmanagedType.I1)>
        Public RDIInstalled As Boolean
        Public RDIMessage As IntPtr
        Public RDIMessageSize As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10, ArraySubType:=UnmanagedType.AsAny)>
        Public RDIDate() As Byte
        Public DaysRemainingAPI As Integer
        <MarshalAs(UnmanagedType.I1)>
        Public CountryLookUpInstalled As Boolean
        <MarshalAs(UnmanagedType.I1)>
        Public AreaCodeLookUpInstalled As Boolean
        <MarshalAs(UnmanagedType.I1)>
        Public AreaCodeLookUpAvailable As Boolean
        Public AreaCodeLookupMessage As IntPtr
        Public AreaCodeLookupMessageSize As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15, ArraySubType:=UnmanagedType.AsAny)>
        Public AreaCodeLookupFileVersions() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10, ArraySubType:=UnmanagedType.AsAny)>
        Public AreaCodeLookUpDate() As Byte
        <MarshalAs(UnmanagedType.I1)>
        Public DPVAPILoaded As Boolean
        Public DPVInstalledMessage As IntPtr
        Public DPVInstalledMessageSize As Integer
        Public DPVOpenMessage As IntPtr
        Public DPVOpenMessageSize As Integer
        <MarshalAs(UnmanagedType.I1)>
        Public DPVDisabled As Boolean
        Public DPVDaysRemaining As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15, ArraySubType:=UnmanagedType.AsAny)>
        Public DPVAPIVersion() As Byte
        <MarshalAs(UnmanagedType.I1)>
        Public LACSLinkInstalled As Boolean
        Public LACSLinkInstalledMessage As IntPtr
        Public LACSLinkInstalledMessageSize As Integer
        <MarshalAs(UnmanagedType.I1)>
        Public LACSLinkOpen As Boolean
        Public LACSLinkOpenMessage As IntPtr
        Public LACSLinkOpenMessageSize As Integer
        <MarshalAs(UnmanagedType.I1)>
        Public LACSLinkDisabled As Boolean
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10, ArraySubType:=UnmanagedType.AsAny)>
        Public LACSLinkDate() As Byte
        ''' <summary>
        ''' Under Pack:=1 the Integer fields that follow byte arrays get no alignment padding, so
        ''' they can start at odd offsets.
        ''' </summary>
        Public LACSLinkReleaseNumber As Integer
        Public LACSLinkDaysRemaining As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15, ArraySubType:=UnmanagedType.AsAny)>
        Public LACSLinkDataType() As Byte
        <MarshalAs(UnmanagedType.I1)>
        Public SuiteLinkInstalled As Boolean
        Public SuiteLinkInstalledMessage As IntPtr
        Public SuiteLinkInstalledMessageSize As Integer
        <MarshalAs(UnmanagedType.I1)>
        Public SuiteLinkOpen As Boolean
        Public SuiteLinkOpenMessage As IntPtr
        Public SuiteLinkOpenMessageSize As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10, ArraySubType:=UnmanagedType.AsAny)>
        Public SuiteLinkDate() As Byte
        Public SuiteLinkReleaseNumber As Integer
        Public SuiteLinkDaysRemaining As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15, ArraySubType:=UnmanagedType.AsAny)>
        Public SuiteLinkDataType() As Byte
        <MarshalAs(UnmanagedType.I1)>
        Public NcoaLinkInstalled As Boolean
        Public NcoaLinkInstalledMessage As IntPtr
        Public NcoaLinkInstalledMessageSize As Integer
        <MarshalAs(UnmanagedType.I1)>
        Public NcoaLinkOpen As Boolean
        Public NcoaLinkOpenMessage As IntPtr
        Public NcoaLinkOpenMessageSize As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10, ArraySubType:=UnmanagedType.AsAny)>
        Public NcoaLinkDate() As Byte
        Public NcoaLinkReleaseNumber As Integer
        Public NcoaLinkDaysRemaining As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15, ArraySubType:=UnmanagedType.AsAny)>
        Public NcoaLinkDataType() As Byte
        ''' <summary>
        ''' The 176-byte tail keeps the record length fixed. The constructor allocates it so the
        ''' marshaler has an array of the declared size to copy.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=176, ArraySubType:=UnmanagedType.AsAny)>
        Public Reserved12() As Byte

        ''' <summary>
        ''' Visual Basic does not allow a structure to declare a parameterless Sub New, so DummyVar
        ''' only makes this constructor callable, and its value is ignored. It clears the flags and
        ''' counters, sets every message size to MAXMSGLEN, leaves every IntPtr at Zero, and leaves
        ''' the date and version arrays Nothing.
        ''' </summary>
        Public Sub New(ByVal DummyVar As Integer)

            Active = False
            ActiveMessageSize = MAXMSGLEN
            DaysRemaining = 0
            AMSAPILoaded = False
            ZIP4Open = False
            ZIP4OpenMessageSize = MAXMSGLEN
            ZIP4Installed = False
            ZIP4InstalledMessageSize = MAXMSGLEN
            CountyNamesAvailable = False
            CountyNamesMessageSize = MAXMSGLEN
            ELOTOpen = False
            ELOTOpenMessageSize = MAXMSGLEN
            ELOTInstalled = False
            ELOTInstalledMessageSize = MAXMSGLEN

            EWSInstalled = False
            EWSOpen = False

            DPVInstalled = False
            DPVOpen = False

            LatLonOpen = False
            LatLonOpenMessageSize = MAXMSGLEN
            LatLonInstalled = False
            LatLonInstalledMessageSize = MAXMSGLEN

            CountryLookupAvailable = False
            CountryLookupMessageSize = MAXMSGLEN


            RDIOpen = False
            RDIInstalled = False
            RDIMessageSize = MAXMSGLEN

            DaysRemainingAPI = 0
            CountryLookUpInstalled = False
            AreaCodeLookUpInstalled = False
            AreaCodeLookUpAvailable = False
            AreaCodeLookupMessageSize = MAXMSGLEN
            DPVAPILoaded = False
            DPVInstalledMessageSize = MAXMSGLEN
            DPVOpenMessageSize = MAXMSGLEN
            DPVDisabled = False
            DPVDaysRemaining = 0
            LACSLinkInstalled = False
            LACSLinkInstalledMessageSize = MAXMSGLEN
            LACSLinkOpen = False
            LACSLinkOpenMessageSize = MAXMSGLEN
            LACSLinkDisabled = False
            LACSLinkDaysRemaining = 0
            SuiteLinkInstalled = False
            SuiteLinkInstalledMessageSize = MAXMSGLEN
            SuiteLinkOpen = False
            SuiteLinkOpenMessageSize = MAXMSGLEN
            SuiteLinkDaysRemaining = 0
            NcoaLinkInstalled = False
            NcoaLinkInstalledMessageSize = MAXMSGLEN
            NcoaLinkOpen = False
            NcoaLinkOpenMessageSize = MAXMSGLEN
            NcoaLinkReleaseNumber = 0
            NcoaLinkDaysRemaining = 0
            ReDim Reserved12(175) 'Reserve 176 Bytes as Padding for Future Expansion

        End Sub
    End Structure
#Disable Warning IDE1006 ' Naming Styles
    ''' <summary>
    ''' The session entry points take the records ByRef. The marshaler copies the managed value out,
    ''' lets the DLL write into it, then copies the result back into the field that was passed. The
    ''' Integer result is the status code given to SetStatusAndRaiseException.
    ''' </summary>
    Private Declare Function OpenZIPFOURceStdCall Lib "ZIPFOURce.dll" Alias "OpenZIPFOURceStdCall" (ByRef EncoderInformation As TEncoderInformation, ByRef EncoderStatus As TEncoderStatus) As Integer
    Private Declare Function CloseZIPFOURceStdCall Lib "ZIPFOURce.dll" Alias "CloseZIPFOURceStdCall" () As Integer
    Private Declare Function GetZIPFOURceStatusStdCall Lib "ZIPFOURce.dll" Alias "GetZIPFOURceStatusStdCall" (ByRef EncoderStatus As TEncoderStatus) As Integer
    ''' <summary>
    ''' Pointer parameters in these entry points are IntPtr, so callers pass the pointer itself at
    ''' the process's pointer size. GenerateReportsStdCall, called nowhere, keeps Integer parameters.
    ''' </summary>
    Friend Declare Function GenerateReportsStdCall Lib "ZIPFOURce.dll" Alias "GenerateReportsStdCall" (ByVal ListNamePointer As Integer, ByVal ListInformationPointer As Integer) As Integer
    ''' <summary>
    ''' Both arguments are raw pointers to HGlobal blocks that the calling method allocates before
    ''' the call and frees after it.
    ''' </summary>
    Private Declare Function StartListStdCall Lib "ZIPFOURce.dll" Alias "StartListStdCall" (ByVal ListNamePointer As IntPtr, ByVal OptionsPointer As IntPtr) As Integer
    Private Declare Function ResetListCountsStdCall Lib "ZIPFOURce.dll" Alias "ResetListCountsStdCall" (ByVal ListNamePointer As IntPtr) As Integer
    ''' <summary>
    ''' GetLists first passes IntPtr.Zero here and reads ListNamesSize back to size the buffer for
    ''' its second call.
    ''' </summary>
    Private Declare Function ListsStdCall Lib "ZIPFOURce.dll" Alias "ListsStdCall" (ByVal ListNamesPointer As IntPtr, ByRef ListNamesSize As Integer, ByRef ListNamesCount As Integer) As Integer
    ''' <summary>
    ''' Length goes in ByRef holding the capacity of the buffer that ErrorMessagePointer addresses.
    ''' </summary>
    Private Declare Function LastErrorStdCall Lib "ZIPFOURce.dll" Alias "LastErrorStdCall" (ByVal ErrorMessagePointer As IntPtr, ByRef Length As Integer) As Integer
    Private Declare Auto Function LoadLibrary Lib "kernel32.dll" (ByVal lpFileName As String) As IntPtr
    ''' <summary>
    ''' Visual Basic Declare statements record the Win32 last error, which is why the constructor
    ''' can read Marshal.GetLastWin32Error and Close can read Err.LastDllError after these calls.
    ''' </summary>
    Private Declare Auto Function LoadLibraryEx Lib "kernel32.dll" (ByVal lpFileName As String, ByVal hFile As IntPtr, ByVal dwFlags As Integer) As IntPtr
    Private Declare Auto Function FreeLibrary Lib "kernel32.dll" (ByVal hModule As IntPtr) As IntPtr
    ''' <summary>
    ''' With flag &amp;H1000 (FORMAT_MESSAGE_FROM_SYSTEM), this writes the system text for an error
    ''' code into the StringBuilder. lpSource and Arguments play no part with that flag and are
    ''' passed as 0.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="FormatMessageA", ExactSpelling:=True, CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function FormatMessage(ByVal dwFlags As Integer, ByVal lpSource As Integer, ByVal dwMessageId As Integer, ByVal dwLanguageId As Integer, ByVal lpBuffer As System.Text.StringBuilder, ByVal nSize As Integer, ByVal Arguments As Integer) As Integer
    End Function
#Enable Warning IDE1006 ' Naming Styles
    ''' <summary>
    ''' Managed copies of the 19 DLL messages. They outlive the unmanaged buffers, so the message
    ''' properties keep returning the last text read even after Close.
    ''' </summary>
    Private _ActiveMessage As String
    Private _AreaCodeLookupMessage As String
    Private _CountryLookupMessage As String
    Private _CountyNamesMessage As String
    Private _DPVInstalledMessage As String
    Private _DPVOpenMessage As String
    Private _ELOTInstalledMessage As String
    Private _ELOTOpenMessage As String
    Private _EncoderInformation As TEncoderInformation
    ''' <summary>
    ''' The single record passed to Open and GetStatus. Its IntPtr fields are the only references to
    ''' the message buffers, so replacing it without FreePointers first would leave those buffers
    ''' allocated.
    ''' </summary>
    Private _EncoderStatus As TEncoderStatus
    Private _LACSLinkInstalledMessage As String
    Private _LACSLinkOpenMessage As String
    Private _LatLonInstalledMessage As String
    Private _LatLonOpenMessage As String
    Private _NcoaLinkInstalledMessage As String
    Private _NcoaLinkOpenMessage As String
    Private _RDIMessage As String
    ''' <summary>
    ''' Open, Close and GetStatus set _StatusCode and _StatusMessage together. The list methods
    ''' change neither.
    ''' </summary>
    Private _StatusCode As Integer
    Private _StatusMessage As String
    Private _SuiteLinkInstalledMessage As String
    Private _SuiteLinkOpenMessage As String
    Private _ZIP4OpenMessage As String
    Private _ZIP4InstalledMessage As String
    ''' <summary>
    ''' The handle from LoadLibraryEx. Close frees it once and then sets it to Zero.
    ''' </summary>
    Private _ZIPFOURceModuleHandle As IntPtr
    Private _RTL70ModuleHandle As IntPtr
    Private _VCL70ModuleHandle As IntPtr
    ''' <summary>
    ''' The options record that StartNcoaList marshals. The constructor fills it once, and after
    ''' that only individual fields change.
    ''' </summary>
    Private _MoveComplyStartListOptions As ZIPFOURceEncode.TEncodingOptions
    Private Const MAXADDRLEN As Integer = 50
    Private Const MAXCITYLEN As Integer = 28
    Private Const MAXABCITYLEN As Integer = 13
    Private Const MAXSTLEN As Integer = 2
    Private Const MAXZIPLEN As Integer = 10
    ''' <summary>
    ''' Of these limits, only MAXMSGLEN is read in this class. It sizes both the null-filled managed
    ''' strings and the unmanaged message buffers, so changing it changes the capacity announced to
    ''' the DLL in every size field.
    ''' </summary>
    Private Const MAXMSGLEN As Integer = 60
    ''' <summary>
    ''' The DLL is loaded here and the constructor throws if that fails, so an instance never exists
    ''' without a loaded module.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'Initialize utilised member variables to larger sizes than supplied during Marshalling
        _MoveComplyStartListOptions = New ZIPFOURceEncode.TEncodingOptions(False)
        _EncoderInformation = New TEncoderInformation
        _EncoderStatus = New TEncoderStatus(0)

        ' Each message starts as 60 nulls, so before any successful Open the message properties
        ' strip every character and return an empty string. "".PadLeft(60, null) and New
        ' String(null, 60) produce the same value.
        _ActiveMessage = "".PadLeft(MAXMSGLEN, CChar(vbNullChar))
        _AreaCodeLookupMessage = "".PadLeft(MAXMSGLEN, CChar(vbNullChar))
        _CountryLookupMessage = "".PadLeft(MAXMSGLEN, CChar(vbNullChar))
        _CountyNamesMessage = "".PadLeft(MAXMSGLEN, CChar(vbNullChar))
        _DPVInstalledMessage = New String(vbNullChar, MAXMSGLEN)
        _DPVOpenMessage = New String(vbNullChar, MAXMSGLEN)
        _ELOTInstalledMessage = "".PadLeft(MAXMSGLEN, CChar(vbNullChar))
        _ELOTOpenMessage = "".PadLeft(MAXMSGLEN, CChar(vbNullChar))
        _LACSLinkInstalledMessage = New String(vbNullChar, MAXMSGLEN)
        _LACSLinkOpenMessage = New String(vbNullChar, MAXMSGLEN)
        _LatLonInstalledMessage = "".PadLeft(MAXMSGLEN, CChar(vbNullChar))
        _LatLonOpenMessage = "".PadLeft(MAXMSGLEN, CChar(vbNullChar))
        _NcoaLinkInstalledMessage = New String(vbNullChar, MAXMSGLEN)
        _NcoaLinkOpenMessage = New String(vbNullChar, MAXMSGLEN)
        _RDIMessage = "".PadLeft(MAXMSGLEN, CChar(vbNullChar))
        _SuiteLinkInstalledMessage = New String(vbNullChar, MAXMSGLEN)
        _SuiteLinkOpenMessage = New String(vbNullChar, MAXMSGLEN)
        _ZIP4OpenMessage = "".PadLeft(MAXMSGLEN, CChar(vbNullChar))
        _ZIP4InstalledMessage = "".PadLeft(MAXMSGLEN, CChar(vbNullChar))
        ' The registry path is joined to the file name with no separator added, so the stored
        ' value must end in a backslash. When the key or value is missing the path is the bare
        ' file name, and the loader's normal search decides which copy is loaded.
        Dim DllPath As String = GetZIPFOURceInstallLocation() & "ZIPFOURce.dll" + vbNullChar
        ' Flag 8 is LOAD_WITH_ALTERED_SEARCH_PATH, which makes Windows search this DLL's own
        ' folder for its dependencies in place of the application folder. Loading by full path
        ' here also means the Declare entry points, which name only ZIPFOURce.dll, bind to the
        ' module already in the process.
        _ZIPFOURceModuleHandle = LoadLibraryEx(DllPath, IntPtr.Zero, 8)

        ' A Zero handle means the load failed. The exception text joins the system text for the
        ' last Win32 error with the path, with its terminating null removed.
        If _ZIPFOURceModuleHandle.ToInt32 = 0 Then
            Dim ErrorText As New Text.StringBuilder(512)
            ' FormatMessage writes at most the StringBuilder's 512-character capacity, and the
            ' path is then appended after whatever system text came back.
            FormatMessage(&H1000, 0, Marshal.GetLastWin32Error(), 0, ErrorText, ErrorText.Capacity, 0)
            ErrorText.Append(DllPath.Replace(vbNullChar, "") + " Or one of it's components could not be found." + vbCrLf)
            Throw New Fentaro.ZIPFOURce.ZIPFOURceException(ErrorText.ToString)
        End If

        ' Create Option Structure To Assign to ZIPFOURce Options When Starting a List
        With _MoveComplyStartListOptions
            ' These values apply to every list this object starts. StartNcoaList overrides only
            ' the NCOALink, MPE, identification and customer fields.
            .AbbreviateCity = False
            .AddCountryInformation = False
            .AreaCodeTimeZoneLookup = False
            .ExtendedMatching = True ' True: Hit 5 Disabled - Backward Compatibility Default
            .FirmAsIs = True
            .FourStateCustomerBarcode = False
            .GeoCodeAddress = False
            .HyphenateZIPCode = False
            .IgnoreNonUSPS = True
            .LACSLinkLookup = True
            .RDILookup = False
            .ReturnCase = ZIPFOURceEncode.ECase.Upper
            .ReturnZIP5CheckDigit = False
            .ReturnZIP5GeoCodes = False
            .StandardizeCity = True
            .StandardizeCountry = False
            .StandardizeDeliveryAddress = True
            .SwapAddressLines = True
            .UseCapitalizationTable = True
            .UseSmallTownDefault = False
            .Reserved2 = False
            .Reserved3 = False
            .Reserved4 = False
            .SuiteLinkLookup = True
            .NoDpvCmra = True
            .NoDpvNoStat = True
            .NoDpvVacant = True
            .AbbreviateAddress = False 'Required to be false for Ncoa & SuiteLink (only applies to CASS)
            .NCOALinkLookup = True
            .TimeOutInterval = 100 ' Default 300
            .MPEMode = True
            .CustomerNumber = 0 'Default Customer Number
        End With

    End Sub
    ''' <summary>
    ''' Order matters here. The message buffers must exist before the call so the DLL has somewhere
    ''' to write, and they are read back only when the status code is not an error. Each Open
    ''' frees the 19 unmanaged buffers of an earlier Open and allocates new ones; Close frees them.
    ''' </summary>
    Public Sub [Open](ByVal EncoderInformation As TEncoderInformation)
        ' The incoming record is stored first because the DLL call takes the field ByRef, so
        ' anything the DLL writes lands in _EncoderInformation and not in the caller's copy.
        _EncoderInformation = EncoderInformation
        ' On the first Open the 19 pointers are all Zero, and FreeHGlobal ignores a Zero pointer.
        ' Later Opens must free before InitEncoderStatus overwrites the fields.
        FreePointers()
        InitEncoderStatus()
        _StatusCode = OpenZIPFOURceStdCall(_EncoderInformation, _EncoderStatus)
        ' A warning code such as 112 ("Invalid State") makes this return False, so the messages
        ' are still copied. An error code such as 3 throws with the mapped text, and its buffers
        ' stay allocated until the next Open or Close frees them.
        If SetStatusAndRaiseException() Then
            _EncoderStatus.Active = False 'Mark ZIPFOURce API Inactive - not currently needed since status throws exception if return code is != 0 and sets status code passed
            Throw New ZIPFOURceException(_StatusMessage)
        Else
            SetEncoderStatusResults()
        End If
    End Sub
    Public Sub Close()
        ' The session is closed before anything is freed. The throw decision is stored instead of
        ' acted on at once, so the buffers and module are released even when the DLL reports an
        ' error.
        _StatusCode = CloseZIPFOURceStdCall()
        Dim RaiseException As Boolean = SetStatusAndRaiseException()
        ' FreePointers must run before _EncoderStatus is replaced below. Run after it, the
        ' pointers would be lost and the 19 buffers would stay allocated.
        FreePointers()
        ' Only the first Close frees the library that the constructor loaded; a Close after a
        ' later Open leaves it loaded for the calls that are bound to it.
        Dim Result As IntPtr = If(_ZIPFOURceModuleHandle = IntPtr.Zero, New IntPtr(1), FreeLibrary(_ZIPFOURceModuleHandle))
        _ZIPFOURceModuleHandle = IntPtr.Zero
        ' The Boolean and numeric properties read False or 0 after Close, and the message sizes
        ' stay MAXMSGLEN for the next Open. The message properties keep their last text.
        _EncoderInformation = Nothing
        _EncoderStatus = New TEncoderStatus(0)
        ' FreeLibrary returns Zero on failure. The value 1, used when the handle was already Zero,
        ' passes this check, so on a repeated Close only the DLL status can raise.
        If Result.ToInt32 = 0 Then
            Throw New ZIPFOURceException("Unable to free ZIPFOURce.dll Library - Return Code: " + Result.ToString + vbCrLf +
                                         "Last Error: " + Err.LastDllError.ToString)
        Else
            If RaiseException Then
                ' Unlike Open and GetStatus, Close appends the numeric code. For example, code 7
                ' gives "Exception in CloseZIPFOURce(Return Code 7)", with no space before the
                ' parenthesis.
                Throw New ZIPFOURceException(_StatusMessage + "(Return Code " & CStr(_StatusCode) & ")")
            End If
        End If
    End Sub
    ''' <summary>
    ''' GetStatus allocates no buffers; the DLL writes into the ones the last Open set up. It must
    ''' therefore follow a successful Open and come before Close, which zeroes those pointers.
    ''' </summary>
    Public Sub GetStatus()

        _StatusCode = GetZIPFOURceStatusStdCall(_EncoderStatus)

        If SetStatusAndRaiseException() Then
            Throw New ZIPFOURceException(_StatusMessage)
        Else
            SetEncoderStatusResults()
        End If
    End Sub
    ''' <summary>
    ''' listName must not be Nothing, because PadRight runs before the Try. The name is null-padded
    ''' to 51 characters: "MAIL" becomes 4 letters plus 47 nulls, and StringToHGlobalAnsi adds a
    ''' terminator, for 52 bytes. A name of 51 characters or more is passed unchanged.
    ''' </summary>
    Public Sub ResetListCounts(listName As String)
        Dim ListNamePointer As IntPtr
        Dim Result As Integer = 0
        Dim ListNameStr As String = listName.PadRight(50 + 1, CChar(vbNullChar))
        Try
            ListNamePointer = Marshal.StringToHGlobalAnsi(ListNameStr)
            Result = ResetListCountsStdCall(ListNamePointer)
            ' The DLL's last-error text is fetched while the name block is still allocated, but
            ' this method does not use it.
            GetZIPFOURceLastError()
        Catch ex As Exception
            Throw ex
        Finally
            ' Finally frees the name block whether the call returns or throws. The result is
            ' checked only afterwards, so the exceptions below never keep the block allocated.
            Marshal.FreeHGlobal(ListNamePointer)
        End Try

        ' Only 0 returns normally. Codes 19, 23 and 24 get specific exceptions, and any other code
        ' reaches Case Else, including codes that SetStatusAndRaiseException treats as warnings.
        Select Case Result
            Case 19
                Throw New ZIPFOURceException("General Exception")
            Case 23
                Throw New ZIPFOURceExceptionListNameNotDefined("List name: " + listName + " is not defined")
            Case 24
                Throw New ZIPFOURceExceptionInternalCountsNotDefined(String.Format("List name {0} counts not defined (ZIPFOURce Error: {1})", ListNameStr, Result.ToString))
            Case 0

            Case Else
                Throw New ZIPFOURceException("ResetListCounts Failed with Result Code: " + Result.ToString)

        End Select
    End Sub

    ''' <summary>
    ''' The options record is changed in place before marshaling, so these values stay in
    ''' _MoveComplyStartListOptions for later calls. ProcessingCategory, MatchingLogic and
    ''' DataReturned each contribute only the code of their first character through Asc, and an
    ''' empty string raises before any DLL call.
    ''' </summary>
    Public Sub StartNcoaList(listName As String, FentaroPafId As Integer, PafId As String, BrokerId As String, AdministratorId As String, ProcessingCategory As String, MatchingLogic As String, NumberOfMonthsRequested As Integer, DataReturned As String, customerNumber As Integer)

        With _MoveComplyStartListOptions
            .NCOALinkLookup = True 'Require NCOALink Verification Format
            .MPEMode = True 'Require MPE Mode
            .FentaroPafId = FentaroPafId
            ' IDs are null-padded to fixed widths (18, 16 and 16) before conversion to ASCII
            ' bytes. For example, PafId "ABC" becomes 3 bytes plus 15 zero bytes. Longer IDs are
            ' not shortened here, and Encoding.ASCII turns non-ASCII characters into '?'.
            .PafId = Encoding.ASCII.GetBytes(PafId.PadRight(18, CChar(vbNullChar)))
            .BrokerAgentId = Encoding.ASCII.GetBytes(BrokerId.PadRight(16, CChar(vbNullChar)))
            .AdministratorId = Encoding.ASCII.GetBytes(AdministratorId.PadRight(16, CChar(vbNullChar)))
            .ProcessingCategory = CByte(Asc(ProcessingCategory))
            .MatchingLogic = CByte(Asc(MatchingLogic))
            .NumberOfMonthsRequested = CInt(NumberOfMonthsRequested)
            .DataReturned = CByte(Asc(DataReturned))
            .CustomerNumber = CInt(customerNumber)
        End With

        Dim Result As Integer = 0
        ' Same 51-character null padding as ResetListCounts, so a short name reaches the DLL as a
        ' 52-byte block.
        Dim ListNameStr As String = listName.PadRight(50 + 1, CChar(vbNullChar))
        Dim ListNamePointer As IntPtr
        Dim ListOptionsPointer As IntPtr
        Dim SER As String
        Try
            ListNamePointer = Marshal.StringToHGlobalAnsi(ListNameStr)
            ' The block is a fixed 107 bytes, so the marshaled size of TEncodingOptions must not
            ' exceed it. StructureToPtr then writes the options into the block.
            ListOptionsPointer = Marshal.AllocHGlobal(107)
            Marshal.StructureToPtr(_MoveComplyStartListOptions, ListOptionsPointer, True)
            Result = StartListStdCall(ListNamePointer, ListOptionsPointer)
            ' The last-error text is captured straight after the call, so the messages for code 19
            ' and for unknown codes can include it along with the option values.
            SER = GetZIPFOURceLastError()
        Catch ex As Exception
            Throw ex
        Finally
            ' FreeHGlobal ignores a Zero pointer, so if the first allocation fails, the
            ' unallocated second block adds no further error here.
            Marshal.FreeHGlobal(ListNamePointer)
            Marshal.FreeHGlobal(ListOptionsPointer)
        End Try

        ' Codes 33 to 45 name the offending argument in their message; for example, code 34 with
        ' PafId "ABC" reports "ABC". Only 0 returns normally, and unlisted codes include the DLL
        ' error text and option values.
        Select Case Result
            Case Is = 19
                Throw New ZIPFOURceException("General Access Violation Calling StartListStdCall" + vbCrLf + vbCrLf +
                                                SER + vbCrLf + vbCrLf +
                                                _MoveComplyStartListOptions.ToValuesString)
            Case Is = 20
                Throw New ZIPFOURceException("RtnFunctionFailed - Error reading List Processor CRM information")
            Case Is = 24
                Throw New ZIPFOURceExceptionInternalCountsNotDefined(String.Format("List name {0} counts not defined (ZIPFOURce Error: {1})", ListNameStr, Result.ToString))
            Case Is = 30
                Throw New ZIPFOURceExceptionListNameNotSpecified("List Name is not specified")
            Case Is = 31
                Throw New ZIPFOURceExceptionListNameAlreadyActive(String.Format("List name {0} already active", ListNameStr))
            Case Is = 32
                Throw New ZIPFOURceExceptionListNameNotStarted(String.Format("List name {0} not started", ListNameStr))
            Case 33
                Throw New ZIPFOURceExceptionPafDbIdNotOnFile(String.Format("FENTARO PAF DB ID {0} not on file", FentaroPafId))
            Case 34
                Throw New ZIPFOURceExceptionPafIdDoesNotMatchPafOnFile(String.Format("PAF ID {0} does not match PAF on file", PafId))
            Case 35
                Throw New ZIPFOURceExceptionPafBrokerAgentIdDoesNotMatchPafOnFile(String.Format("Broker/Agent ID {0} does not match PAF on file", BrokerId))
            Case 36
                Throw New ZIPFOURceExceptionPafAdministratorIdDoesNotMatchPafOnFile(String.Format("Administrator ID {0} does not match PAF on file", AdministratorId))
            Case 40
                Throw New ZIPFOURceException("Error Connectiong to PAF database")
            Case 41
                Throw New ZIPFOURceException("Error querying PAF database")
            Case 42
                Throw New ZIPFOURceExceptionPafOnFileIsNotConfirmed(String.Format("FENTARO PAF DB ID {0} is not confirmed", FentaroPafId))
            Case 43
                Throw New ZIPFOURceExceptionPafOnFileIsDeleted(String.Format("FENTARO PAF DB ID {0} is deleted", FentaroPafId))
            Case 44
                Throw New ZIPFOURceExceptionPafOnFileIsExpired(String.Format("FENTARO PAF DB ID {0} is expired", FentaroPafId))
            Case 45
                Throw New ZIPFOURceExceptionNcoaLinkPlatformIdOfPafDoesNotMatchProcessingRequested(String.Format("FENTARO PAF DB ID {0} NCOALink platform doesn't match processing requested", FentaroPafId))
            Case 0

            Case Else
                Throw New ZIPFOURceException("Unknown Error Calling StartListStdCall" + vbCrLf + vbCrLf +
                                                SER + vbCrLf + vbCrLf +
                                                _MoveComplyStartListOptions.ToValuesString)
        End Select
    End Sub
    ''' <summary>
    ''' The lists come from two calls. The first, with IntPtr.Zero, reports the size and count; the
    ''' second fills a buffer of size+1 nulls. CRLF-separated text such as "A\r\nB\r\n" loses its
    ''' final CRLF and splits into {"A","B"}. If the DLL reports size 0 and writes nothing, the
    ''' result is one empty element. The return codes of ListsStdCall are not checked.
    ''' </summary>
    Public Function GetLists() As String()
        Dim ListsStr As String = ""
        Dim ListsPointer As IntPtr
        Dim SizeListsStr As Integer = 0
        Dim CountListsStr As Integer = 0

        Dim ListsIn As String() = Nothing

        ' The pointer is Zero before the Try, so the Finally free has no effect if the first call
        ' throws before any allocation.
        ListsPointer = IntPtr.Zero
        Try
            ListsStdCall(IntPtr.Zero, SizeListsStr, CountListsStr)
            ListsStr = "".PadRight(SizeListsStr + 1, ASCIINUL)
            ListsPointer = Marshal.StringToHGlobalAnsi(ListsStr)
            ListsStdCall(ListsPointer, SizeListsStr, CountListsStr)
            ListsStr = Marshal.PtrToStringAnsi(ListsPointer)
            If ListsStr.EndsWith(vbCrLf) Then ListsStr = Left(ListsStr, ListsStr.Length - 2)
            ListsIn = ListsStr.Split(New String() {vbCrLf}, StringSplitOptions.None)

            Return ListsIn
        Finally
            Marshal.FreeHGlobal(ListsPointer)
        End Try


    End Function
    ''' <summary>
    ''' A 1024-character null buffer is allocated and its length passed in. PtrToStringAnsi reads up
    ''' to the first null, and any exception during the call becomes a fixed message instead of
    ''' propagating.
    ''' </summary>
    Public Function GetZIPFOURceLastError() As String
        Dim ErrorMessagePointer As IntPtr
        Dim ErrorMessage As String = "".PadRight(1024, CChar(vbNullChar))
        Dim Length As Integer = ErrorMessage.Length
        Try
            ErrorMessagePointer = Marshal.StringToHGlobalAnsi(ErrorMessage)
            LastErrorStdCall(ErrorMessagePointer, Length)
            ErrorMessage = Marshal.PtrToStringAnsi(ErrorMessagePointer)
        Catch
            ErrorMessage = "Error Getting Last ZIPFOURce Error"
        Finally
            Marshal.FreeHGlobal(ErrorMessagePointer)
        End Try
        Return ErrorMessage.Replace(vbNullChar, "")
    End Function
    'Sets Encoder Status Pointers to actual External Unmanaged Memory to allow ZIP FOURce DLL to update status
    Private Sub InitEncoderStatus()
        ' Each call allocates a fresh buffer per message from a template of MAXMSGLEN nulls, so
        ' every buffer holds the MAXMSGLEN characters that the size fields announce, plus a
        ' terminator, whatever text the last Open read back.
        Dim Template As String = New String(vbNullChar, MAXMSGLEN)
        ' All 19 pointer fields are overwritten without freeing what they held. Open calls this
        ' only after FreePointers, and that order must be kept.
        With _EncoderStatus
            .ActiveMessage = Marshal.StringToHGlobalAnsi(Template)
            .ZIP4OpenMessage = Marshal.StringToHGlobalAnsi(Template)
            .ZIP4InstalledMessage = Marshal.StringToHGlobalAnsi(Template)
            .CountyNamesMessage = Marshal.StringToHGlobalAnsi(Template)
            .ELOTOpenMessage = Marshal.StringToHGlobalAnsi(Template)
            .ELOTInstalledMessage = Marshal.StringToHGlobalAnsi(Template)
            .LatLonOpenMessage = Marshal.StringToHGlobalAnsi(Template)
            .LatLonInstalledMessage = Marshal.StringToHGlobalAnsi(Template)
            .CountryLookupMessage = Marshal.StringToHGlobalAnsi(Template)
            .RDIMessage = Marshal.StringToHGlobalAnsi(Template)
            .AreaCodeLookupMessage = Marshal.StringToHGlobalAnsi(Template)
            .DPVOpenMessage = Marshal.StringToHGlobalAnsi(Template)
            .DPVInstalledMessage = Marshal.StringToHGlobalAnsi(Template)
            .LACSLinkOpenMessage = Marshal.StringToHGlobalAnsi(Template)
            .LACSLinkInstalledMessage = Marshal.StringToHGlobalAnsi(Template)
            .NcoaLinkOpenMessage = Marshal.StringToHGlobalAnsi(Template)
            .NcoaLinkInstalledMessage = Marshal.StringToHGlobalAnsi(Template)
            .SuiteLinkOpenMessage = Marshal.StringToHGlobalAnsi(Template)
            .SuiteLinkInstalledMessage = Marshal.StringToHGlobalAnsi(Template)
        End With
    End Sub
    ''' <summary>
    ''' Frees the 19 fields that InitEncoderStatus sets but leaves the pointer values in place. Open
    ''' reallocates the pointers and Close replaces the record right after this, so a block is never
    ''' freed twice.
    ''' </summary>
    Private Sub FreePointers()
        With _EncoderStatus
            Marshal.FreeHGlobal(.ActiveMessage)
            Marshal.FreeHGlobal(.ZIP4OpenMessage)
            Marshal.FreeHGlobal(.ZIP4InstalledMessage)
            Marshal.FreeHGlobal(.CountyNamesMessage)
            Marshal.FreeHGlobal(.ELOTOpenMessage)
            Marshal.FreeHGlobal(.ELOTInstalledMessage)
            Marshal.FreeHGlobal(.LatLonOpenMessage)
            Marshal.FreeHGlobal(.LatLonInstalledMessage)
            Marshal.FreeHGlobal(.CountryLookupMessage)
            Marshal.FreeHGlobal(.RDIMessage)
            Marshal.FreeHGlobal(.AreaCodeLookupMessage)
            Marshal.FreeHGlobal(.DPVOpenMessage)
            Marshal.FreeHGlobal(.DPVInstalledMessage)
            Marshal.FreeHGlobal(.LACSLinkOpenMessage)
            Marshal.FreeHGlobal(.LACSLinkInstalledMessage)
            Marshal.FreeHGlobal(.NcoaLinkOpenMessage)
            Marshal.FreeHGlobal(.NcoaLinkInstalledMessage)
            Marshal.FreeHGlobal(.SuiteLinkOpenMessage)
            Marshal.FreeHGlobal(.SuiteLinkInstalledMessage)
        End With
    End Sub
    ''' <summary>
    ''' Copies each buffer's text up to its first null into the managed fields; the buffers stay
    ''' allocated. Open and GetStatus call this only after a non-error code, so after an error the
    ''' managed messages keep the text of the previous successful call.
    ''' </summary>
    Private Sub SetEncoderStatusResults()
        With _EncoderStatus
            _ActiveMessage = Marshal.PtrToStringAnsi(.ActiveMessage)
            _ZIP4OpenMessage = Marshal.PtrToStringAnsi(.ZIP4OpenMessage)
            _ZIP4InstalledMessage = Marshal.PtrToStringAnsi(.ZIP4InstalledMessage)
            _CountyNamesMessage = Marshal.PtrToStringAnsi(.CountyNamesMessage)
            _ELOTOpenMessage = Marshal.PtrToStringAnsi(.ELOTOpenMessage)
            _ELOTInstalledMessage = Marshal.PtrToStringAnsi(.ELOTInstalledMessage)
            _LatLonOpenMessage = Marshal.PtrToStringAnsi(.LatLonOpenMessage)
            _LatLonInstalledMessage = Marshal.PtrToStringAnsi(.LatLonInstalledMessage)
            _CountryLookupMessage = Marshal.PtrToStringAnsi(.CountryLookupMessage)
            _RDIMessage = Marshal.PtrToStringAnsi(.RDIMessage)
            _AreaCodeLookupMessage = Marshal.PtrToStringAnsi(.AreaCodeLookupMessage)
            _DPVOpenMessage = Marshal.PtrToStringAnsi(.DPVOpenMessage)
            _DPVInstalledMessage = Marshal.PtrToStringAnsi(.DPVInstalledMessage)
            _LACSLinkOpenMessage = Marshal.PtrToStringAnsi(.LACSLinkOpenMessage)
            _LACSLinkInstalledMessage = Marshal.PtrToStringAnsi(.LACSLinkInstalledMessage)
            _NcoaLinkOpenMessage = Marshal.PtrToStringAnsi(.NcoaLinkOpenMessage)
            _NcoaLinkInstalledMessage = Marshal.PtrToStringAnsi(.NcoaLinkInstalledMessage)
            _SuiteLinkOpenMessage = Marshal.PtrToStringAnsi(.SuiteLinkOpenMessage)
            _SuiteLinkInstalledMessage = Marshal.PtrToStringAnsi(.SuiteLinkInstalledMessage)
        End With
    End Sub
    ''' <summary>
    ''' Returns True when the caller should throw. Code 0, code 27 and the codes listed from 110 to
    ''' 198 set their text and fall through to Return False. Codes 1 to 26, 199 and any unlisted
    ''' value, such as 150 (which gets "Unknown Error"), return True.
    ''' </summary>
    Private Function SetStatusAndRaiseException() As Boolean
        Select Case _StatusCode
            Case Is = 0
                _StatusMessage = "Successful"
            Case Is = 1
                _StatusMessage = "ZIP FOURce DLL Has Expired"
                Return True
            Case Is = 2
                _StatusMessage = "Exception Using TEncoderInformation"
                Return True
            Case Is = 3
                _StatusMessage = "Exception Opening ZIPFOURce"
                Return True
            Case Is = 4
                _StatusMessage = "Exception Activating ZIPFOURce"
                Return True
            Case Is = 5
                _StatusMessage = "ZIPFOURce is not Active"
                Return True
            Case Is = 6
                _StatusMessage = "Exception Returning TEncodeStatus - ZIPFOURce Open and Active"
                Return True
            Case Is = 7
                _StatusMessage = "Exception in CloseZIPFOURce"
                Return True
            Case Is = 8
                _StatusMessage = "TEncodingOptions is NULL"
                Return True
            Case Is = 9
                _StatusMessage = "Access Violation : Set ZIPFOURce Options"
                Return True
            Case Is = 10
                _StatusMessage = "TEncodingInformation is NULL"
                Return True
            Case Is = 11
                _StatusMessage = "Exception Encoding Address"
                Return True
            Case Is = 12
                _StatusMessage = "Encode Address Failed"
                Return True
            Case Is = 13
                _StatusMessage = "Exception Initializing/Loading Optional ZIPFOURce Features"
                Return True
            Case Is = 14
                _StatusMessage = "Trial Version Has Expired"
                Return True
            Case Is = 15
                _StatusMessage = "ZIP FOURce ZIP+4 Encoder is Not Active"
                Return True
            Case Is = 16
                _StatusMessage = "Exception in ZIP FOURce Web EncodeAddress Method"
                Return True
            Case Is = 17
                _StatusMessage = "Input parameters are not assigned"
                Return True
            Case Is = 18
                _StatusMessage = "Buffer insufficient for result"
                Return True
            Case Is = 19
                _StatusMessage = "General Exception"
                Return True
            Case Is = 20
                _StatusMessage = "General function failure"
                Return True
            Case Is = 21
                _StatusMessage = "Function call successful - buffer insufficient for result"
                Return True
            Case Is = 22
                _StatusMessage = "General function failure - buffer insufficient for result"
                Return True
            Case Is = 23
                _StatusMessage = "Specified list name is not active"
                Return True
            Case Is = 24
                _StatusMessage = "Internal counts are not defined"
                Return True
            Case Is = 25
                _StatusMessage = "Internal counts integer overflow"
                Return True
            Case Is = 26
                _StatusMessage = "Internal counts conversion error"
                Return True
            Case Is = 27
                _StatusMessage = "ZIPFOURce DPV/LACSLink lookup is not disabled"
                ' ZFW Are warnings, not errors - do not raise exceptions
            Case Is = 110
                _StatusMessage = "Invalid Address"
            Case Is = 111
                _StatusMessage = "Invalid Zip"
            Case Is = 112
                _StatusMessage = "Invalid State"
            Case Is = 113
                _StatusMessage = "Invalid City"
            Case Is = 117
                _StatusMessage = "Insufficient Data"
            Case Is = 121
                _StatusMessage = "Not Found"
            Case Is = 122
                _StatusMessage = "Multiple Addresses"
            Case Is = 123
                _StatusMessage = "Error in Primary"
            Case Is = 131
                _StatusMessage = "Single"
            Case Is = 132
                _StatusMessage = "Default"
            Case Is = 133
                _StatusMessage = "Not Deliverable"
            Case Is = 139
                _StatusMessage = "LACS Link Conversion"
            Case Is = 198
                _StatusMessage = "Non USPS"
            Case Is = 199
                ' 199 is the only code above 27 listed here that raises.
                _StatusMessage = "Error"
                Return True
            Case Else
                _StatusMessage = "Unknown Error"
                Return True
        End Select
        Return False
    End Function
    ''' <summary>
    ''' Reads the last status snapshot directly. It is False before Open and after Close, since both
    ''' leave a freshly constructed TEncoderStatus.
    ''' </summary>
    ReadOnly Property Active As Boolean
        Get
            Return _EncoderStatus.Active
        End Get
    End Property
    ''' <summary>
    ''' Trim runs before the nulls are removed, so it only strips whitespace from text that does not
    ''' end in nulls. Text read back by SetEncoderStatusResults contains no nulls, while the
    ''' constructor's 60 nulls collapse to an empty string.
    ''' </summary>
    ReadOnly Property ActiveMessage As String
        Get
            Return _ActiveMessage.Trim.Replace(vbNullChar, "")
        End Get
    End Property
    ReadOnly Property AMSAPILoaded As Boolean
        Get
            Return _EncoderStatus.AMSAPILoaded
        End Get
    End Property
    ''' <summary>
    ''' The version arrays are Nothing until a DLL call has marshaled the record back. GetString
    ''' then throws, so the Catch returns an empty string before Open and after Close.
    ''' </summary>
    ReadOnly Property AMSAPIVersion As String
        Get
            Try
                Return Text.Encoding.ASCII.GetString(_EncoderStatus.AMSAPIVersion).Trim.Replace(vbNullChar, "")
            Catch
                Return ""
            End Try
        End Get
    End Property
    ReadOnly Property AreaCodeLookupAvailable As Boolean
        Get
            Return _EncoderStatus.AreaCodeLookUpAvailable
        End Get
    End Property
    ''' <summary>
    ''' Decodes the 10 date bytes as ASCII and parses them with Convert.ToDateTime under the current
    ''' culture. Any failure, including the Nothing array before Open, yields 1/1/1900.
    ''' </summary>
    ReadOnly Property AreaCodeLookupDate As Date
        Get
            Try
                Return Convert.ToDateTime(Text.Encoding.ASCII.GetString(_EncoderStatus.AreaCodeLookUpDate))
            Catch ex As Exception
                Return #1/1/1900# ' If this date is returned, the AreaCode data is not installed
            End Try
        End Get
    End Property
    ReadOnly Property AreaCodeLookupFileVersions As String
        Get
            Try
                Return Text.Encoding.ASCII.GetString(_EncoderStatus.AreaCodeLookupFileVersions).Trim.Replace(vbNullChar, "")
            Catch
                Return ""
            End Try
        End Get
    End Property
    ReadOnly Property AreaCodeLookupInstalled As Boolean
        Get
            Return _EncoderStatus.AreaCodeLookUpInstalled
        End Get
    End Property
    ReadOnly Property AreaCodeLookupMessage As String
        Get
            Return _AreaCodeLookupMessage.Trim.Replace(vbNullChar, "")
        End Get
    End Property
    ReadOnly Property CountryLookupAvailable As Boolean
        Get
            Return _EncoderStatus.CountryLookupAvailable
        End Get
    End Property
    ''' <summary>
    ''' Uses the same decoding and the same 1/1/1900 fallback as the other date properties. The
    ''' fallback also covers an array never filled by an Open.
    ''' </summary>
    ReadOnly Property CountryLookupDate As Date
        Get
            Try
                Return Convert.ToDateTime(Text.Encoding.ASCII.GetString(_EncoderStatus.CountryLookupDate))
            Catch
                Return #1/1/1900# ' If this date is returned, the Country data is not installed
            End Try
        End Get
    End Property
    ReadOnly Property CountryLookupFileVersions As String
        Get
            Try
                Return Text.Encoding.ASCII.GetString(_EncoderStatus.CountryLookupFileVersions).Trim.Replace(vbNullChar, "")
            Catch
                Return ""
            End Try
        End Get
    End Property
    ReadOnly Property CountryLookupInstalled As Boolean
        Get
            Return _EncoderStatus.CountryLookUpInstalled
        End Get
    End Property
    ReadOnly Property CountryLookupMessage As String
        Get
            Return _CountryLookupMessage.Trim.Replace(vbNullChar, "")
        End Get
    End Property
    ReadOnly Property CountyNamesAvailable As Boolean
        Get
            Return _EncoderStatus.CountyNamesAvailable
        End Get
    End Property
    ReadOnly Property CountyNamesMessage As String
        Get
            Return _CountyNamesMessage.Trim.Replace(vbNullChar, "")
        End Get
    End Property
    ''' <summary>
    ''' Comes straight from the last snapshot and reads 0 again after Close replaces it.
    ''' </summary>
    ReadOnly Property DaysRemaining As Integer
        Get
            Return _EncoderStatus.DaysRemaining
        End Get
    End Property
    ReadOnly Property DaysRemainingAPI As Integer
        Get
            Return _EncoderStatus.DaysRemainingAPI
        End Get
    End Property
    ReadOnly Property DPVAPILoaded As Boolean
        Get
            Return _EncoderStatus.DPVAPILoaded
        End Get
    End Property
    ReadOnly Property DPVAPIVersion As String
        Get
            Try
                Return Text.Encoding.ASCII.GetString(_EncoderStatus.DPVAPIVersion).Trim.Replace(vbNullChar, "")
            Catch
                Return ""
            End Try
        End Get
    End Property
    ReadOnly Property DPVDate As Date
        Get
            Try
                Return Convert.ToDateTime(Text.Encoding.ASCII.GetString(_EncoderStatus.DPVDate))
            Catch
                Return #1/1/1900# ' If this date is returned, the DPV data is not installed
            End Try
        End Get
    End Property
    ReadOnly Property DPVDaysRemaining As Integer
        Get
            Return _EncoderStatus.DPVDaysRemaining
        End Get
    End Property
    ReadOnly Property DPVDisabled As Boolean
        Get
            Return _EncoderStatus.DPVDisabled
        End Get
    End Property
    ReadOnly Property DPVInstalled As Boolean
        Get
            Return _EncoderStatus.DPVInstalled
        End Get
    End Property
    ReadOnly Property DPVInstalledMessage As String
        Get
            Return _DPVInstalledMessage.Trim.Replace(vbNullChar, "")
        End Get
    End Property
    ReadOnly Property DPVOpen As Boolean
        Get
            Return _EncoderStatus.DPVOpen
        End Get
    End Property
    ReadOnly Property DPVOpenMessage As String
        Get
            Return _DPVOpenMessage.Trim.Replace(vbNullChar, "")
        End Get
    End Property
    ReadOnly Property ELOTDate As Date
        Get
            Try
                Return Convert.ToDateTime(Text.Encoding.ASCII.GetString(_EncoderStatus.ELOTDate))
            Catch
                Return #1/1/1900# ' If this date is returned, the ELOTNames directory does not exist
            End Try

        End Get
    End Property
    ReadOnly Property ELOTFileVersions As String
        Get
            Try
                Return Text.Encoding.ASCII.GetString(_EncoderStatus.ELOTFileVersions).Trim.Replace(vbNullChar, "")
            Catch
                Return ""
            End Try
        End Get
    End Property
    ReadOnly Property ELOTInstalled As Boolean
        Get
            Return _EncoderStatus.ELOTInstalled
        End Get
    End Property
    ReadOnly Property ELOTInstalledMessage As String
        Get
            Return _ELOTInstalledMessage.Trim.Replace(vbNullChar, "")
        End Get
    End Property
    ReadOnly Property ELOTOpen As Boolean
        Get
            Return _EncoderStatus.ELOTOpen
        End Get
    End Property
    ReadOnly Property ELOTOpenMessage As String
        Get
            Return _ELOTOpenMessage.Trim.Replace(vbNullChar, "")
        End Get
    End Property
    ''' <summary>
    ''' With Pack:=1 and SizeConst 96, this is 10 flag bytes plus 96 reserved bytes, so 106.
    ''' </summary>
    ReadOnly Property EncoderInformationSize As Integer
        Get
            Return Marshal.SizeOf(_EncoderInformation)
        End Get
    End Property
    ''' <summary>
    ''' Marshal.SizeOf counts each IntPtr at the process pointer size, so this figure differs
    ''' between 32-bit and 64-bit processes, while the byte arrays and Integers keep their sizes.
    ''' </summary>
    ReadOnly Property EncoderStatusSize As Integer
        Get
            Return Marshal.SizeOf(_EncoderStatus)
        End Get
    End Property
    ReadOnly Property EWSDate As Date
        Get
            Try
                Return Convert.ToDateTime(Text.Encoding.ASCII.GetString(_EncoderStatus.EWSDate))
            Catch
                Return #1/1/1900# ' If this date is returned, the ELOTNames directory does not exist
            End Try
        End Get
    End Property
    ReadOnly Property EWSInstalled As Boolean
        Get
            Return _EncoderStatus.EWSInstalled
        End Get
    End Property
    ReadOnly Property EWSOpen As Boolean
        Get
            Return _EncoderStatus.EWSOpen
        End Get
    End Property
    ''' <summary>
    ''' Before any Open, and again after Close, the array is Nothing, so this returns an empty
    ''' string.
    ''' </summary>
    ReadOnly Property LACSLinkDataType As String
        Get
            Try
                Return Text.Encoding.ASCII.GetString(_EncoderStatus.LACSLinkDataType).Trim.Replace(vbNullChar, "")
            Catch
                Return ""
            End Try
        End Get
    End Property
    ReadOnly Property LACSLinkDate As Date
        Get
            Try
                Return Convert.ToDateTime(Text.Encoding.ASCII.GetString(_EncoderStatus.LACSLinkDate))
            Catch
                Return #1/1/1900# ' If this date is returned, the LACSLink Directory Does not exist ??
            End Try
        End Get
    End Property
    ReadOnly Property LACSLinkDaysRemaining As Integer
        Get
            Return _EncoderStatus.LACSLinkDaysRemaining
        End Get
    End Property
    ReadOnly Property LACSLinkDisabled As Boolean
        Get
            Return _EncoderStatus.LACSLinkDisabled
        End Get
    End Property
    ReadOnly Property LACSLinkInstalled As Boolean
        Get
            Return _EncoderStatus.LACSLinkInstalled
        End Get
    End Property
    ReadOnly Property LACSLinkInstalledMessage As String
        Get
            Return _LACSLinkInstalledMessage.Trim.Replace(vbNullChar, "")
        End Get
    End Property
    ReadOnly Property LACSLinkOpen As Boolean
        Get
            Return _EncoderStatus.LACSLinkOpen
        End Get
    End Property
    ReadOnly Property LACSLinkOpenMessage As String
        Get
            Return _LACSLinkOpenMessage.Trim.Replace(vbNullChar, "")
        End Get
    End Property
    ReadOnly Property LACSLinkReleaseNumber As Integer
        Get
            Return _EncoderStatus.LACSLinkReleaseNumber
        End Get
    End Property
    ''' <summary>
    ''' Same parse as ZIP4Date. A value the current culture cannot read returns 1/1/1900 instead of
    ''' raising.
    ''' </summary>
    ReadOnly Property LatLonDate As Date
        Get
            Try
                Return Convert.ToDateTime(Text.Encoding.ASCII.GetString(_EncoderStatus.LatLonDate))
            Catch
                Return #1/1/1900# ' If this date is returned, the LatLonNames directory does not exist
            End Try

        End Get
    End Property
    ReadOnly Property LatLonFileVersions As String
        Get
            Try
                Return Text.Encoding.ASCII.GetString(_EncoderStatus.LatLonFileVersions).Trim.Replace(vbNullChar, "")
            Catch
                Return ""
            End Try
        End Get
    End Property
    ReadOnly Property LatLonInstalled As Boolean
        Get
            Return _EncoderStatus.LatLonInstalled
        End Get
    End Property
    ReadOnly Property LatLonInstalledMessage As String
        Get
            Return _LatLonInstalledMessage.Trim.Replace(vbNullChar, "")
        End Get
    End Property
    ReadOnly Property LatLonOpen As Boolean
        Get
            Return _EncoderStatus.LatLonOpen
        End Get
    End Property
    ReadOnly Property LatLonOpenMessage As String
        Get
            Return _LatLonOpenMessage.Trim.Replace(vbNullChar, "")
        End Get
    End Property
    ReadOnly Property NcoaLinkInstalled As Boolean
        Get
            Return _EncoderStatus.NcoaLinkInstalled
        End Get
    End Property
    ReadOnly Property NcoaLinkInstalledMessage As String
        Get
            Return _NcoaLinkInstalledMessage.Trim.Replace(vbNullChar, "")
        End Get
    End Property
    ReadOnly Property NcoaLinkOpen As Boolean
        Get
            Return _EncoderStatus.NcoaLinkOpen
        End Get
    End Property
    ReadOnly Property NcoaLinkOpenMessage As String
        Get
            Return _NcoaLinkOpenMessage.Trim.Replace(vbNullChar, "")
        End Get
    End Property
    ''' <summary>
    ''' Uses the same decode and fallback as the other dates. The array is replaced with Nothing by
    ''' Close, so this returns 1/1/1900 afterwards.
    ''' </summary>
    ReadOnly Property NcoaLinkDate As Date
        Get
            Try
                Return Convert.ToDateTime(Text.Encoding.ASCII.GetString(_EncoderStatus.NcoaLinkDate))
            Catch
                Return #1/1/1900# ' If this date is returned, the LatLonNames directory does not exist
            End Try

        End Get
    End Property
    ReadOnly Property NcoaLinkReleaseNumber As Integer
        Get
            Return _EncoderStatus.NcoaLinkReleaseNumber
        End Get
    End Property
    ReadOnly Property NcoaLinkDaysRemaining As Integer
        Get
            Return _EncoderStatus.NcoaLinkDaysRemaining
        End Get
    End Property
    ReadOnly Property NcoaLinkDataType As String
        Get
            Try
                Return Text.Encoding.ASCII.GetString(_EncoderStatus.NcoaLinkDataType).Trim.Replace(vbNullChar, "")
            Catch
                Return ""
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Unlike the other dates, this first checks that the decoded text contains "/" after its first
    ''' character. Text without one, such as ten zero bytes, returns 1/1/1900 without raising, and
    ''' DateTime.Parse is used in place of Convert.ToDateTime.
    ''' </summary>
    ReadOnly Property RDIDate As Date
        Get
            Try
                If Text.Encoding.ASCII.GetString(_EncoderStatus.RDIDate).IndexOf("/") > 0 Then
                    Return DateTime.Parse(Text.Encoding.ASCII.GetString(_EncoderStatus.RDIDate))
                Else
                    Return #1/1/1900# ' If this date is returned, the RDI data is not installed
                End If
            Catch
                Return #1/1/1900# ' If this date is returned, the RDI data is not installed
            End Try

        End Get
    End Property
    ReadOnly Property RDIInstalled As Boolean
        Get
            Return _EncoderStatus.RDIInstalled
        End Get
    End Property
    ReadOnly Property RDIOpen As Boolean
        Get
            Return _EncoderStatus.RDIOpen
        End Get
    End Property
    ReadOnly Property RDIMessage As String
        Get
            Return _RDIMessage.Trim.Replace(vbNullChar, "")
        End Get
    End Property
    ''' <summary>
    ''' Holds the code from the last Open, Close or GetStatus. Close stores its code before
    ''' throwing, so this still reports it afterwards.
    ''' </summary>
    ReadOnly Property StatusCode As Integer
        Get
            Return _StatusCode
        End Get
    End Property
    ''' <summary>
    ''' Returns the text set by the last Open, Close or GetStatus, with whitespace trimmed. The list
    ''' methods do not update it.
    ''' </summary>
    ReadOnly Property StatusMessage As String
        Get
            Return _StatusMessage.Trim
        End Get
    End Property
    ReadOnly Property SuiteLinkDataType As String
        Get
            Try
                Return Text.Encoding.ASCII.GetString(_EncoderStatus.SuiteLinkDataType).Trim.Replace(vbNullChar, "")
            Catch
                Return ""
            End Try
        End Get
    End Property
    ReadOnly Property SuiteLinkDate As Date
        Get
            Try
                Return Convert.ToDateTime(Text.Encoding.ASCII.GetString(_EncoderStatus.SuiteLinkDate))
            Catch
                Return #1/1/1900# ' If this date is returned, the Suite Directory Does not exist ??
            End Try
        End Get
    End Property
    ReadOnly Property SuiteLinkDaysRemaining As Integer
        Get
            Return _EncoderStatus.SuiteLinkDaysRemaining
        End Get
    End Property
    ReadOnly Property SuiteLinkInstalled As Boolean
        Get
            Return _EncoderStatus.SuiteLinkInstalled
        End Get
    End Property
    ReadOnly Property SuiteLinkInstalledMessage As String
        Get
            Return _SuiteLinkInstalledMessage.Trim.Replace(vbNullChar, "")
        End Get
    End Property
    ReadOnly Property SuiteLinkOpen As Boolean
        Get
            Return _EncoderStatus.SuiteLinkOpen
        End Get
    End Property
    ReadOnly Property SuiteLinkOpenMessage As String
        Get
            Return _SuiteLinkOpenMessage.Trim.Replace(vbNullChar, "")
        End Get
    End Property
    ''' <summary>
    ''' Comes from the last snapshot and reads 0 before Open and after Close.
    ''' </summary>
    ReadOnly Property SuiteLinkReleaseNumber As Integer
        Get
            Return _EncoderStatus.SuiteLinkReleaseNumber
        End Get
    End Property
    ReadOnly Property ZIP4Date As Date
        Get
            Try
                Return Convert.ToDateTime(Text.Encoding.ASCII.GetString(_EncoderStatus.ZIP4Date))
            Catch
                Return #1/1/1900# ' If this date is returned, the ZIP4 Directory Does not exist ??
            End Try
        End Get
    End Property
    ReadOnly Property ZIP4Installed As Boolean
        Get
            Return _EncoderStatus.ZIP4Installed
        End Get
    End Property
    ReadOnly Property ZIP4InstalledMessage As String
        Get
            Return _ZIP4InstalledMessage.Trim.Replace(vbNullChar, "")
        End Get
    End Property
    ReadOnly Property ZIP4Open As Boolean
        Get
            Return _EncoderStatus.ZIP4Open
        End Get
    End Property
    ReadOnly Property ZIP4OpenMessage As String
        Get
            Return _ZIP4OpenMessage.Trim.Replace(vbNullChar, "")
        End Get
    End Property
    ''' <summary>
    ''' Unlike the other version properties, this text is not trimmed, so spaces in the 15 bytes
    ''' survive; only nulls are removed.
    ''' </summary>
    ReadOnly Property ZIPFOURceVersion As String
        Get
            Try
                Return Text.Encoding.ASCII.GetString(_EncoderStatus.ZIPFOURceVersion).Replace(vbNullChar, "")
            Catch
                Return ""
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Reads the install folder from HKEY_LOCAL_MACHINE, opening the key read-only. A missing key
    ''' and a missing value both yield "", and the key is closed once the value is read.
    ''' </summary>
    Private Function GetZIPFOURceInstallLocation() As String
        Dim FENTAROKey As RegistryKey
        Dim Key As String = "Software\\" & "FENTARO Software\\" & "ZIP FOURce\\" & "Paths"
        Dim Result As String = ""
        FENTAROKey = Registry.LocalMachine.OpenSubKey(Key, False)
        If FENTAROKey IsNot Nothing Then
            Result = CType(FENTAROKey.GetValue("FENTARO_Path", ""), String)
            FENTAROKey.Close()
        End If
        Return Result
    End Function
#Disable Warning IDE0060 ' Remove unused parameter
    ''' <summary>
    ''' Turns a managed string into an HGlobal ANSI copy plus its character count, or Zero and 0 for
    ''' an empty string, which fits the pointer and size pairs in TEncoderStatus. S must not be
    ''' Nothing, and a non-Zero pointer must later go to freePointer.
    ''' </summary>
    Private Shared Sub setStringPointer(ByRef S As String, ByRef P As IntPtr, ByRef L As Integer)
#Enable Warning IDE0060 ' Remove unused parameter
        If S.Length = 0 Then
            P = IntPtr.Zero
            L = 0
        Else
            P = Marshal.StringToHGlobalAnsi(S)
            L = S.Length
        End If
    End Sub
    ''' <summary>
    ''' Frees the block and zeroes the caller's variable, so a repeated call passes Zero, which
    ''' FreeHGlobal ignores.
    ''' </summary>
    Private Shared Sub freePointer(ByRef P As IntPtr)
        Marshal.FreeHGlobal(P)
        P = IntPtr.Zero
    End Sub
End Class
