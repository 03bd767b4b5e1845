' Wraps one native address-encoding call per record. Callers set the In* and IM* properties, whose
' setters cut and pad each value to a fixed width, and then call Encode. Encode copies every
' input, and a pre-filled buffer for every output, into unmanaged ANSI memory, records their
' pointers and sizes in a TEncodingInformation, and passes that record's address to
' EncodeAddressStdCall. SetStatusAndRaiseException either makes Encode throw or lets it read the
' record and buffers back into private fields, which the read-only properties strip and trim.
' Clear must run between records, the ZIPFOURce object must stay Active, and a Finally frees every
' block.
Option Strict On
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

''' <summary>
''' Each instance holds one record's inputs and outputs in private string fields sized to the native
''' buffers. It also holds a persistent TEncodingInformation that every Encode reuses and
''' overwrites.
''' </summary>
Public Class ZIPFOURceEncode

#Region "Public constants"
    ''' <summary>
    ''' Widths are in characters, and every In, Out and Raw text buffer is one longer. For example,
    ''' address lines are padded to MAXADDRLEN + 1 = 51 and sent with size 51.
    ''' </summary>
    Public Const MAXADDRLEN As Integer = 50
    ''' <summary>
    ''' City, urbanization and county buffers use this width, as do both street-name arrays: ReDim
    ''' MAXCITYLEN - 1 gives 28 elements, matching their SizeConst of 28.
    ''' </summary>
    Public Const MAXCITYLEN As Integer = 28
    ''' <summary>
    ''' The city abbreviation buffer is sent as 14 bytes. The record's private Reserved11 array is
    ''' also sized from this constant, at 13 elements.
    ''' </summary>
    Public Const MAXABCITYLEN As Integer = 13
    ''' <summary>
    ''' The state buffer is three characters: two letters and one pad character.
    ''' </summary>
    Public Const MAXSTLEN As Integer = 2
    ''' <summary>
    ''' The ZIP buffer holds ten characters plus one pad character. The InZIPCode setter strips
    ''' hyphens before cutting to this width, so a nine-digit ZIP+4 fits with a character to spare.
    ''' </summary>
    Public Const MAXZIPLEN As Integer = 10

    Public Const MAXMSGLEN As Integer = 60

    ''' <summary>
    ''' Marshalled size of TEncodingInformation in a 32-bit process. Encode allocates the block at
    ''' this size or at the structure's marshalled size, whichever is larger.
    ''' </summary>
    Public Const ENCODESIZE As Integer = 1982
    ''' <summary>
    ''' AreaCode and TimeZone are fixed byte arrays of exactly these lengths with no terminator
    ''' slot, and Clear pads their strings to the same lengths.
    ''' </summary>
    Public Const AREACODELEN As Integer = 3
    Public Const TIMEZONELEN As Integer = 10

    ''' <summary>
    ''' The list-name string and its buffer are MAXLISTNAMELEN + 1 = 255 characters long.
    ''' </summary>
    Public Const MAXLISTNAMELEN As Integer = 254 ' limiting string length to 254 so that a byte can hold the length

#End Region 'Public constants


#Region "Public enumerations"

    ''' <summary>
    ''' Stored and marshalled as one byte, so the values run from Upper = 0 to AsIs = 4. A
    ''' TEncodingOptions built with False carries Upper because that branch leaves ReturnCase at its
    ''' default.
    ''' </summary>
    Public Enum ECase As Byte
        Upper
        Lower
        Mixed
        Automatic
        AsIs
    End Enum

    ''' <summary>
    ''' Members count up from 1 in declared order, so InternalDropAddress = 1 through
    ''' SecondaryRequired = 6. The value 0, which Clear leaves, matches no member.
    ''' </summary>
    Public Enum EDpvNsrc
        InternalDropAddress = 1
        CDS
        Collision
        CMZ
        RegularNoStat
        SecondaryRequired
    End Enum

    'From digest
    Public Enum EReturnCode
        ''' <summary>
        ''' Encode converts the record's two ASCII ReturnCode bytes through their number, so "22"
        ''' becomes MultipleResponseNoDefault. A number with no member, such as 24, is kept as a
        ''' bare value, and text that is not a number makes the conversion throw
        ''' InvalidCastException.
        ''' </summary>
        InvalidAddress = 10
        InvalidCityStateZIPCode = 11
        InvalidState = 12
        InvalidCity = 13
        InsufficientData = 17
        AddressNotFound = 21
        MultipleResponseNoDefault = 22
        ErrorInPrimary = 23
        SingleResponseExactMatch = 31
        DefaultResponse = 32
        NonDeliverableAddress = 33
        LACSLinkConversion = 39
        NonUSPSAddress = 98
        ErrorEncodingAddress = 99
    End Enum
#End Region 'Public enumerations


#Region "Private structures"

    ''' <summary>
    ''' Sequential layout with pack 1 gives the native side the fields in declaration order with no
    ''' padding. Reordering, adding or resizing a field shifts every later offset, and Encode relies
    ''' on the packed total of 107 bytes.
    ''' </summary>
    <CLSCompliant(False), StructLayout(LayoutKind.Sequential, pack:=1)>
    Public Structure TEncodingOptions
        ''' <summary>
        ''' Each flag is marshalled as a single byte (I1) instead of a four-byte BOOL. This keeps
        ''' ReturnCase and the 29 Booleans as 30 contiguous bytes at offsets 0 to 29.
        ''' </summary>
        <MarshalAs(UnmanagedType.I1)> Public ReturnCase As ECase
        <MarshalAs(UnmanagedType.I1)> Public FirmAsIs As Boolean
        <MarshalAs(UnmanagedType.I1)> Public UseCapitalizationTable As Boolean
        <MarshalAs(UnmanagedType.I1)> Public SwapAddressLines As Boolean
        <MarshalAs(UnmanagedType.I1)> Public StandardizeDeliveryAddress As Boolean
        <MarshalAs(UnmanagedType.I1)> Public StandardizeCity As Boolean
        <MarshalAs(UnmanagedType.I1)> Public AbbreviateCity As Boolean
        <MarshalAs(UnmanagedType.I1)> Public ExtendedMatching As Boolean
        <MarshalAs(UnmanagedType.I1)> Public UseSmallTownDefault As Boolean
        <MarshalAs(UnmanagedType.I1)> Public HyphenateZIPCode As Boolean
        <MarshalAs(UnmanagedType.I1)> Public IgnoreNonUSPS As Boolean
        <MarshalAs(UnmanagedType.I1)> Public Reserved2 As Boolean
        <MarshalAs(UnmanagedType.I1)> Public Reserved3 As Boolean
        <MarshalAs(UnmanagedType.I1)> Public Reserved4 As Boolean
        <MarshalAs(UnmanagedType.I1)> Public StandardizeCountry As Boolean
        <MarshalAs(UnmanagedType.I1)> Public GeoCodeAddress As Boolean
        <MarshalAs(UnmanagedType.I1)> Public ReturnZIP5GeoCodes As Boolean
        <MarshalAs(UnmanagedType.I1)> Public RDILookup As Boolean   ' Previously named IncludeCensusCodes, added 12.14.8
        <MarshalAs(UnmanagedType.I1)> Public AddCountryInformation As Boolean   ' Previously named IncludeAreaCodeTimeZone, added 12.14.8
        <MarshalAs(UnmanagedType.I1)> Public AreaCodeTimeZoneLookup As Boolean
        <MarshalAs(UnmanagedType.I1)> Public ReturnZIP5CheckDigit As Boolean
        <MarshalAs(UnmanagedType.I1)> Public LACSLinkLookup As Boolean
        <MarshalAs(UnmanagedType.I1)> Public FourStateCustomerBarcode As Boolean
        <MarshalAs(UnmanagedType.I1)> Public SuiteLinkLookup As Boolean
        <MarshalAs(UnmanagedType.I1)> Public NoDpvCmra As Boolean       'New options 20.3.11
        <MarshalAs(UnmanagedType.I1)> Public NoDpvNoStat As Boolean     'New options 20.3.11
        <MarshalAs(UnmanagedType.I1)> Public NoDpvVacant As Boolean     'New options 20.3.11
        <MarshalAs(UnmanagedType.I1)> Public AbbreviateAddress As Boolean      'New Option 7.8.11
        <MarshalAs(UnmanagedType.I1)> Public Reserved4a As Boolean      'New 7.8.11 - Previously Name CMZDiagnostic
        <MarshalAs(UnmanagedType.I1)> Public NCOALinkLookup As Boolean
        Public FentaroPafId As Integer
        ''' <summary>
        ''' The three identifier arrays must hold exactly 18, 16 and 16 bytes, at offsets 34, 52 and
        ''' 68. The constructor fills each by ASCII-encoding a padded string of that length.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18, ArraySubType:=UnmanagedType.AsAny)>
        Public PafId As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16, ArraySubType:=UnmanagedType.AsAny)>
        Public BrokerAgentId As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16, ArraySubType:=UnmanagedType.AsAny)>
        Public AdministratorId As Byte()
        Public ProcessingCategory As Byte
        Public MatchingLogic As Byte
        ''' <summary>
        ''' Pack 1 leaves these integers unaligned: NumberOfMonthsRequested sits at offset 86,
        ''' TimeOutInterval at 91 and CustomerNumber at 96.
        ''' </summary>
        Public NumberOfMonthsRequested As Integer
        Public DataReturned As Byte
        Public TimeOutInterval As Integer
        <MarshalAs(UnmanagedType.I1)> Public MPEMode As Boolean
        Public CustomerNumber As Integer
        ''' <summary>
        ''' This field is private, so ToValuesString skips it. Its seven bytes fill offsets 100 to
        ''' 106 and bring the record to 107 bytes.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7, ArraySubType:=UnmanagedType.AsAny)> Private Reserved5 As Byte()

        'Constructor used to initialize a TEncodingOptions structure.
        Public Sub New(ByVal SetDefaults As Boolean)
            ' A structure cannot declare a parameterless Sub New, so a Boolean picks between two
            ' presets. True turns on ten flags, among them FirmAsIs, ExtendedMatching,
            ' IgnoreNonUSPS, AreaCodeTimeZoneLookup and ReturnZIP5CheckDigit; False leaves every
            ' flag off.
            If SetDefaults Then
                ReturnCase = ECase.Upper
                FirmAsIs = True
                UseCapitalizationTable = True
                SwapAddressLines = True
                StandardizeDeliveryAddress = True
                StandardizeCity = True
                AbbreviateCity = True
                ExtendedMatching = True
                UseSmallTownDefault = False
                HyphenateZIPCode = False
                IgnoreNonUSPS = True
                StandardizeCountry = False
                GeoCodeAddress = False
                ReturnZIP5GeoCodes = False
                RDILookup = False
                AddCountryInformation = False
                AreaCodeTimeZoneLookup = True
                ReturnZIP5CheckDigit = True
                LACSLinkLookup = False
                SuiteLinkLookup = False
                FourStateCustomerBarcode = False
                NoDpvCmra = False       'New options 20.3.11
                NoDpvNoStat = False     'New options 20.3.11
                NoDpvVacant = False     'New options 20.3.11
                AbbreviateAddress = False      'New Option 7.8.11
                Reserved4a = False      'New 7.8.11 - Previously Name CMZDiagnostic
                NCOALinkLookup = False
                FentaroPafId = 0
                ReDim PafId(17)
                ' ASCII encoding gives one byte per character, so the 18-character padded string
                ' yields exactly the 18 bytes PafId declares.
                PafId = System.Text.Encoding.ASCII.GetBytes("".PadRight(18, ASCIINUL))
                ReDim BrokerAgentId(15)
                BrokerAgentId = System.Text.Encoding.ASCII.GetBytes("".PadRight(16, ASCIINUL))
                ReDim AdministratorId(15)
                AdministratorId = System.Text.Encoding.ASCII.GetBytes("".PadRight(16, ASCIINUL))
                ProcessingCategory = 0
                MatchingLogic = 0
                NumberOfMonthsRequested = 0
                DataReturned = 0
                TimeOutInterval = 0
                MPEMode = False
                CustomerNumber = 0
            Else
                ' ReturnCase is not assigned in this branch, so it stays 0, which is ECase.Upper,
                ' the same case as the default preset.
                FirmAsIs = False
                UseCapitalizationTable = False
                SwapAddressLines = False
                StandardizeDeliveryAddress = False
                StandardizeCity = False
                AbbreviateCity = False
                ExtendedMatching = False
                UseSmallTownDefault = False
                HyphenateZIPCode = False
                IgnoreNonUSPS = False
                StandardizeCountry = False
                GeoCodeAddress = False
                ReturnZIP5GeoCodes = False
                RDILookup = False
                AddCountryInformation = False
                AreaCodeTimeZoneLookup = False
                ReturnZIP5CheckDigit = False
                LACSLinkLookup = False
                SuiteLinkLookup = False
                FourStateCustomerBarcode = False
                NoDpvCmra = False       'New options 20.3.11
                NoDpvNoStat = False     'New options 20.3.11
                NoDpvVacant = False     'New options 20.3.11
                AbbreviateAddress = False      'New Option 7.8.11
                Reserved4a = False      'New 7.8.11 - Previously Name CMZDiagnostic
                NCOALinkLookup = False
                FentaroPafId = 0
                ReDim PafId(17)
                PafId = System.Text.Encoding.ASCII.GetBytes("".PadRight(18, ASCIINUL))
                ReDim BrokerAgentId(15)
                BrokerAgentId = System.Text.Encoding.ASCII.GetBytes("".PadRight(16, ASCIINUL))
                ReDim AdministratorId(15)
                AdministratorId = System.Text.Encoding.ASCII.GetBytes("".PadRight(16, ASCIINUL))
                ProcessingCategory = 0
                MatchingLogic = 0
                NumberOfMonthsRequested = 0
                DataReturned = 0
                TimeOutInterval = 0
                MPEMode = False
                CustomerNumber = 0
            End If
            ' Both presets clear the reserved flags and give Reserved5 seven elements (ReDim 6).
            ' Every embedded array therefore exists before StructureToPtr marshals the options.
            Reserved2 = False
            Reserved3 = False
            Reserved4 = False
            ReDim Reserved5(6)
        End Sub

        ''' <summary>
        ''' Lists each public field as "name : value" by reflection. Private fields such as
        ''' Reserved5 are left out, and byte arrays print their type name instead of their bytes.
        ''' </summary>
        Public Function ToValuesString() As String
            Dim sb As New System.Text.StringBuilder
            sb.AppendLine("{" & Me.GetType().ToString & "}")
            For Each fld In Me.GetType.GetFields
                If fld IsNot Nothing Then
                    sb.AppendLine(String.Format("   {0} : {1}", fld.Name, fld.GetValue(Me)))
                End If
            Next
            ToValuesString = sb.ToString
        End Function
    End Structure


    ''' <summary>
    ''' The full record exchanged with EncodeAddressStdCall, packed with no padding. IntPtr fields
    ''' take the process pointer size, so Marshal.SizeOf of this structure depends on bitness: 1982
    ''' bytes (ENCODESIZE) in a 32-bit process, 2158 in a 64-bit one. The Reserved arrays keep
    ''' later fields at their native offsets, so their SizeConst values must not change.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, pack:=1)>
    Private Structure TEncodingInformation

#Region "Private variables"
        ''' <summary>
        ''' Zero unless the EncodingOptions property has been assigned. In that case Encode points
        ''' it at a 107-byte marshalled copy of _Options and frees that copy after the call.
        ''' </summary>
        Public EncodingOptions As IntPtr
        ''' <summary>
        ''' Points at a fresh ANSI copy of _ListName, which Clear and the setter keep at 255
        ''' characters.
        ''' </summary>
        Public ListName As IntPtr

        ''' <summary>
        ''' Encode fills these from the IM strings, which the setters pad to exactly 2, 3, 6 and 9
        ''' characters, so each converts to that many bytes.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2, ArraySubType:=UnmanagedType.AsAny)> Public IMBBarcodeIdentifier() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3, ArraySubType:=UnmanagedType.AsAny)> Public IMServiceTypeIdentifier() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6, ArraySubType:=UnmanagedType.AsAny)> Public IMCustomerIdentifier() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9, ArraySubType:=UnmanagedType.AsAny)> Public IMSequenceNumber() As Byte

        ''' <summary>
        ''' Encode never writes the reserved arrays. After the first call they carry whatever bytes
        ''' the previous read-back returned, and they only hold the offsets of later fields.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=76, ArraySubType:=UnmanagedType.AsAny)> Private Reserved0() As Byte

        ''' <summary>
        ''' For each call, Encode sets every input pointer to a newly allocated ANSI copy of the
        ''' matching In field and frees that copy in its Finally. After Encode returns, these
        ''' addresses no longer point to live memory.
        ''' </summary>
        Public InFirm As IntPtr
        Public InName As IntPtr
        Public InSecondaryAddressLine As IntPtr
        Public InAddressLine3 As IntPtr
        Public InAddressLine2 As IntPtr
        Public InAddressLine1 As IntPtr
        Public InUrbanization As IntPtr
        Public InCity As IntPtr
        Public InState As IntPtr
        Public Reserved2 As IntPtr
        Public InZIPCode As IntPtr              'space for the "-" delimiter
        Public InCountry As IntPtr
        ''' <summary>
        ''' Two 19-byte fields with no terminator slot, filled from strings padded to exactly 19
        ''' characters.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=19, ArraySubType:=UnmanagedType.AsAny)> Public InEmdp1() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=19, ArraySubType:=UnmanagedType.AsAny)> Public InEmdp2() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=358, ArraySubType:=UnmanagedType.AsAny)> Public Reserved3() As Byte

        ''' <summary>
        ''' Each output here is a pointer paired with an Integer size. Encode points Firm through
        ''' City at the Raw* buffers, while CityAbbreviation, State and ZIPCode get the
        ''' OutCityAbbreviation, OutState and OutZIPCode buffers.
        ''' </summary>
        Public Firm As IntPtr
        Public FirmSize As Integer
        ''' <summary>
        ''' Private fields that Encode never assigns; they keep the offsets of the pairs after them.
        ''' </summary>
        Private Reserved4 As IntPtr
        Private Reserved5 As Integer

        Public SecondaryAddressLine As IntPtr
        Public SecondaryAddressLineSize As Integer
        Public AddressLine3 As IntPtr
        Public AddressLine3Size As Integer
        Public AddressLine2 As IntPtr
        Public AddressLine2Size As Integer
        Public AddressLine1 As IntPtr
        Public AddressLine1Size As Integer
        Public Urbanization As IntPtr
        Public UrbanizationSize As Integer
        Public City As IntPtr
        Public CitySize As Integer
        Public CityAbbreviation As IntPtr
        Public CityAbbreviationSize As Integer
        Public State As IntPtr
        Public StateSize As Integer
        Public ZIPCode As IntPtr
        Public ZIPCodeSize As Integer

        ''' <summary>
        ''' Parsed address parts as fixed byte arrays. Encode reads them only when
        ''' OptionReturnParsedAddressInformation is True. StreetName, Suffix and UnitDesignator feed
        ''' the RawParsed values, and their Answer counterparts feed the Parsed values.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10, ArraySubType:=UnmanagedType.AsAny)> Public PrimaryNumber() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2, ArraySubType:=UnmanagedType.AsAny)> Public Predirectional() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=28, ArraySubType:=UnmanagedType.AsAny)> Public StreetName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4, ArraySubType:=UnmanagedType.AsAny)> Public Suffix() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2, ArraySubType:=UnmanagedType.AsAny)> Public Postdirectional() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4, ArraySubType:=UnmanagedType.AsAny)> Public UnitDesignator() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8, ArraySubType:=UnmanagedType.AsAny)> Public UnitNumber() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3, ArraySubType:=UnmanagedType.AsAny)> Public PMBDesignator() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8, ArraySubType:=UnmanagedType.AsAny)> Public PMBNumber() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=28, ArraySubType:=UnmanagedType.AsAny)> Public AnswerStreetName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4, ArraySubType:=UnmanagedType.AsAny)> Public AnswerSuffix() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4, ArraySubType:=UnmanagedType.AsAny)> Public AnswerUnitDesignator() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=31, ArraySubType:=UnmanagedType.AsAny)> Public Reserved6() As Byte

        ''' <summary>
        ''' Encode points the Answer pointers at the Out* buffers, each sized one past its width.
        ''' AnswerCountyName and its size are zero unless OptionReturnCounty is True.
        ''' </summary>
        Public AnswerFirm As IntPtr
        Public AnswerFirmSize As Integer
        Public Reserved7 As IntPtr
        Public Reserved8 As Integer
        Public AnswerSecondaryAddressLine As IntPtr
        Public AnswerSecondaryAddressLineSize As Integer
        Public AnswerAddressLine3 As IntPtr
        Public AnswerAddressLine3Size As Integer
        Public AnswerAddressLine2 As IntPtr
        Public AnswerAddressLine2Size As Integer
        Public AnswerAddressLine1 As IntPtr
        Public AnswerAddressLine1Size As Integer
        Public AnswerUrbanization As IntPtr
        Public AnswerUrbanizationSize As Integer
        Public AnswerCity As IntPtr
        Public AnswerCitySize As Integer
        Public AnswerCountyName As IntPtr
        Public AnswerCountyNameSize As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=192, ArraySubType:=UnmanagedType.AsAny)> Public Reserved9() As Byte

        ''' <summary>
        ''' Single-byte codes become one-character strings through Chr, and short arrays become
        ''' strings of exactly their length through ASCII decoding.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2, ArraySubType:=UnmanagedType.AsAny)> Public DeliveryPoint() As Byte
        Public CheckDigit As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4, ArraySubType:=UnmanagedType.AsAny)> Public CarrierRoute() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5, ArraySubType:=UnmanagedType.AsAny)> Public EnhancedLineOfTravel() As Byte
        Public RecordType As Byte

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3, ArraySubType:=UnmanagedType.AsAny)> Public FIPSCountyCode() As Byte
        ''' <summary>
        ''' The raw county buffer is allocated on every call. Its size is sent as 0, and it is read
        ''' back, only according to OptionReturnCounty.
        ''' </summary>
        Public CountyName As IntPtr
        Public CountyNameSize As Integer
        Public LACSIndicator As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2, ArraySubType:=UnmanagedType.AsAny)> Public CongressionalDistrict() As Byte

        ''' <summary>
        ''' Two ASCII digits that Encode converts to EReturnCode.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2, ArraySubType:=UnmanagedType.AsAny)> Public ReturnCode() As Byte
        ''' <summary>
        ''' Decoded as 100 characters; the Footnotes getter then removes ASCIINUL and every space.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100, ArraySubType:=UnmanagedType.AsAny)> Public Footnotes() As Byte
        Public DPV As Byte
        Public DPVCMRA As Byte
        Public DPVFP As Byte
        Public DPVNoStat As Byte
        Public DPVVacant As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6, ArraySubType:=UnmanagedType.AsAny)> Public Reserved9B() As Byte

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10, ArraySubType:=UnmanagedType.AsAny)> Public DPVFootnotes() As Byte
        Public RDI As Byte               'Relative delivery instructions
        ''' <summary>
        ''' One-byte Booleans that Encode copies straight into _DPVDisabled and _LACSLinkDisabled.
        ''' </summary>
        <MarshalAs(UnmanagedType.I1)> Public DPVDisabled As Boolean 'New 20.5.11
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2, ArraySubType:=UnmanagedType.AsAny)> Public LACSFootnote() As Byte
        Public LACSLinkIndicator As Byte
        <MarshalAs(UnmanagedType.I1)> Public LACSLinkDisabled As Boolean 'New 20.5.11
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2, ArraySubType:=UnmanagedType.AsAny)> Public SuiteLinkFootnote() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6, ArraySubType:=UnmanagedType.AsAny)> Public FinanceNumber() As Byte

        Public AddressRecords As Integer
        Public AddressRecordList As IntPtr
        Public AddressRecordListCount As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=337, ArraySubType:=UnmanagedType.AsAny)> Public Reserved10() As Byte

        ''' <summary>
        ''' Country receives the Raw country buffer and AnswerCountry receives the OutCountry
        ''' buffer, both sent as 51 bytes.
        ''' </summary>
        Public Country As IntPtr
        Public CountrySize As Integer
        Public AnswerCountry As IntPtr
        Public AnswerCountrySize As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2, ArraySubType:=UnmanagedType.AsAny)> Public CountryCode() As Byte
        <MarshalAs(UnmanagedType.I1)> Public GeoCoded As Boolean
        ''' <summary>
        ''' Eight-byte doubles (R8) that Encode copies into _Latitude and _Longitude unchanged.
        ''' </summary>
        <MarshalAs(UnmanagedType.R8)> Public Latitude As Double
        <MarshalAs(UnmanagedType.R8)> Public Longitude As Double

        ''' <summary>
        ''' No terminator slot; the AreaCode and TimeZone getters trim the decoded text and drop
        ''' ASCIINUL.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3, ArraySubType:=UnmanagedType.AsAny)> Public AreaCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10, ArraySubType:=UnmanagedType.AsAny)> Public TimeZone() As Byte
        <MarshalAs(UnmanagedType.I1)> Public DayLightSavings As Boolean

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=31, ArraySubType:=UnmanagedType.AsAny)> Public IMDataPayLoad() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=65, ArraySubType:=UnmanagedType.AsAny)> Public IMCharacterString() As Byte

        ''' <summary>
        ''' Each name pointer is paired with a size of MAXADDRLEN + 1. Every successful Encode reads
        ''' it back at that length, whatever the NCOALink options are.
        ''' </summary>
        Public NcoaLinkQueryBusinessName As IntPtr
        Public NcoaLinkQueryBusinessNameSize As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2, ArraySubType:=UnmanagedType.AsAny)> Public NcoaLinkFootnote() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2, ArraySubType:=UnmanagedType.AsAny)> Public AnkLinkFootnote() As Byte

        Public MoveType As Byte
        ''' <summary>
        ''' Ten bytes that Encode decodes as ASCII, strips of ASCIINUL and parses with
        ''' DateTime.TryParse.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10, ArraySubType:=UnmanagedType.AsAny)>
        Public MoveEffectiveDate() As Byte
        Public AcsAddressType As Byte
        Public NcoaLinkQueryPrefixName As IntPtr
        Public NcoaLinkQueryPrefixNameSize As Integer
        Public NcoaLinkQueryFirstName As IntPtr
        Public NcoaLinkQueryFirstNameSize As Integer
        Public NcoaLinkQueryMiddleName As IntPtr
        Public NcoaLinkQueryMiddleNameSize As Integer
        Public NcoaLinkQueryLastName As IntPtr
        Public NcoaLinkQueryLastNameSize As Integer
        Public NcoaLinkQuerySuffixName As IntPtr
        Public NcoaLinkQuerySuffixNameSize As Integer

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=13, ArraySubType:=UnmanagedType.AsAny)> Private Reserved11() As Byte
        Public ZIP5ValidFlag As Byte                'This field will be populated for any domestic address where an ZIP CodeT(c) is present.
        Public POBOXOnlyFlag As Byte                'This field identifies if a ZIP CodeT(c) is a ZIP CodeT(c) Only ZIP CodeT(c) that has only a ZIP CodeT(c) Box Number (P.O. BOX) assigned.
        Public DPVPBSAIndicator As Byte             'This field indicates whether an address is defined as "PBSA".
        Public DPVNSLIndicator As Byte              'This field indicates whether a simple International business address is defined as "No Street Level Information".
        Public DPVDNAIndicator As Byte              'This field indicates whether a high rise business delivery has instructions that mail must be picked up by the addressee. Populated for DPV when DNA exists.
        Public DPVPOBoxThrowback As Byte             'If "Y", Secondary information was not provided. This field indicates that no action is required but should not be considered a valid DPV match.
        Public DPVNDDIndicator As Byte              'Internal flag for NDD
        Public DPVNDDMonIndicator As Byte           'Earliest Monday Drop for NDD Zip5
        Public DPVNDDTueIndicator As Byte           'Earliest Tuesday Drop for NDD Zip5
        Public DPVNDDWedIndicator As Byte           'Earliest Wednesday Drop for NDD Zip5
        Public DPVNDDThuIndicator As Byte           'Earliest Thursday Drop for NDD Zip5
        Public DPVNDDFriIndicator As Byte           'Earliest Friday Drop for NDD Zip5
        Public DPVNDDSatIndicator As Byte           'Earliest Saturday Drop for NDD Zip5
        Public DPVNDDSunIndicator As Byte           'Earliest Sunday Drop for NDD Zip5
        ''' <summary>
        ''' Two characters that Encode converts to EDpvNsrc only when they are not blank.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2, ArraySubType:=UnmanagedType.AsAny)> Public DPVNSRC() As Byte           'Source of address
        Public DPVEnhancedCode As Byte
        Public DPVDrop As Byte                      'Defined and used internally
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2, ArraySubType:=UnmanagedType.AsAny)> Public OriginalDP() As Byte           'Original Delivery Point Value

        ''' <summary>
        ''' Private tail padding; together with the other reserved arrays it fixes the record's
        ''' total marshalled size.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=191, ArraySubType:=UnmanagedType.AsAny)> Private Reserved14() As Byte
#End Region 'Private variables


#Region "Constructors and Descriptor"

        ''' <summary>
        ''' DummyVar only selects this constructor, because a structure cannot declare a
        ''' parameterless Sub New. Every embedded array gets its length here; ReDim n makes n + 1
        ''' elements, so Reserved0(75) is 76 bytes.
        ''' </summary>
        Public Sub New(ByVal DummyVar As Integer)
            ReDim IMBBarcodeIdentifier(1)
            ReDim IMServiceTypeIdentifier(3)
            ReDim IMCustomerIdentifier(5)
            ReDim IMSequenceNumber(8)

            ReDim Reserved0(75)

            ReDim InEmdp1(18)
            ReDim InEmdp2(18)

            ReDim Reserved3(357)

            ReDim PrimaryNumber(9)
            ReDim Predirectional(1)
            ReDim StreetName(MAXCITYLEN - 1)
            ReDim Suffix(3)
            ReDim Postdirectional(1)
            ReDim UnitDesignator(3)
            ReDim UnitNumber(7)
            ReDim PMBDesignator(2)
            ReDim PMBNumber(7)
            ReDim AnswerStreetName(MAXCITYLEN - 1)
            ReDim AnswerSuffix(3)
            ReDim AnswerUnitDesignator(3)
            ReDim Reserved6(30)

            ReDim Reserved9(191)

            ReDim DeliveryPoint(1)
            ReDim CarrierRoute(3)
            ReDim EnhancedLineOfTravel(4)
            ReDim FIPSCountyCode(2)
            ReDim CongressionalDistrict(1)
            ReDim ReturnCode(1)
            ReDim Footnotes(99)
            ReDim Reserved9B(5)
            ReDim DPVFootnotes(9)
            ReDim LACSFootnote(1)
            ReDim SuiteLinkFootnote(1)
            ReDim FinanceNumber(5)

            ReDim Reserved10(336)


            ReDim CountryCode(1)
            ReDim AreaCode(AREACODELEN - 1)
            ReDim TimeZone(TIMEZONELEN - 1)

            ReDim IMDataPayLoad(30)
            ReDim IMCharacterString(64)

            ReDim NcoaLinkFootnote(1)
            ReDim AnkLinkFootnote(1)
            ReDim MoveEffectiveDate(9)

            ReDim Reserved11(MAXABCITYLEN - 1)
            ReDim DPVNSRC(1)
            ReDim OriginalDP(1)

            ReDim Reserved14(190)

            GeoCoded = False
            Latitude = 0
            Longitude = 0
            DayLightSavings = False
        End Sub

        ''' <summary>
        ''' Same reflection dump as the options version. Because vbCrLf is appended before
        ''' AppendLine's own line break, each entry is followed by a blank line.
        ''' </summary>
        Public Function ToValuesString() As String
            Dim sb As New System.Text.StringBuilder
            sb.AppendLine("{" & Me.GetType().ToString & "}")
            For Each fld In Me.GetType.GetFields
                If fld IsNot Nothing Then
                    sb.AppendLine(String.Format("   {0} : {1}", fld.Name, fld.GetValue(Me)) & vbCrLf)
                End If
            Next
            ToValuesString = sb.ToString
        End Function

#End Region 'Constructors

    End Structure

#End Region 'Private structures


#Region "Private Variables"
    Private _AreaCode As String
    Private _CarrierRoute As String
    Private _CheckDigit As String
    Private _CongressionalDistrict As String
    Private _Country As String
    Private _DayLightSavingsIndicator As Boolean
    Private _DeliveryPoint As String
    Private _DPV As String
    Private _DPVCMRA As String
    Private _DPVDisabled As Boolean
    Private _DPVFootnotes As String
    Private _DPVFP As String
    Private _DPVNoStat As String
    Private _DPVVacant As String
    Private _DPVPBSAIndicator As String
    Private _DPVNSLIndicator As String
    Private _DPVDNAIndicator As String
    Private _DPVPOBoxThrowback As String
    Private _DPVNDDIndicator As String
    Private _DPVNDDMonIndicator As String
    Private _DPVNDDTueIndicator As String
    Private _DPVNDDWedIndicator As String
    Private _DPVNDDThuIndicator As String
    Private _DPVNDDFriIndicator As String
    Private _DPVNDDSatIndicator As String
    Private _DPVNDDSunIndicator As String
    Private _DPVNSRC As EDpvNsrc
    Private _DPVEnhancedCode As String
    Private _DPVDrop As String
    ''' <summary>
    ''' Created once per instance with every array sized. Encode overwrites its pointers, sizes and
    ''' inputs on each call, then replaces the whole value with the record read back. Clear never
    ''' resets it.
    ''' </summary>
    Private _EncodingInformation As TEncodingInformation = New TEncodingInformation(0)
    Private _EnhancedLineOfTravel As String
    Private _FinanceNumber As String
    Private _FIPSCountyCode As String
    Private _Footnotes As String
    Private _IMBarcodeIdentifier As String
    Private _IMCharacterString As String
    Private _IMCustomerIdentifier As String
    Private _IMDataPayLoad As String
    Private _IMServiceTypeIdentifier As String
    Private _IMSequenceNumber As String
    Private _GeoCoded As Boolean
    Private _InAddressLine1 As String
    Private _InAddressLine2 As String
    Private _InAddressLine3 As String
    Private _InCity As String
    Private _InCountry As String
    Private _InEmdp1 As String
    Private _InEmdp2 As String
    Private _InFirm As String
    Private _InName As String
    Private _InSecondaryAddressLine As String
    Private _InState As String
    Private _InUrbanization As String
    Private _InZIPCode As String
    Private _LACSIndicator As String
    Private _LACSLinkDisabled As Boolean
    Private _LACSLinkFootnote As String
    Private _LACSLinkIndicator As String
    Private _Latitude As Double
    Private _ListName As String
    Private _Longitude As Double
    ''' <summary>
    ''' Starts with every flag off. It is not sent until the EncodingOptions setter sets
    ''' _OptionsSet.
    ''' </summary>
    Private _Options As TEncodingOptions = New TEncodingOptions(False)
    ''' <summary>
    ''' Clear does not reset this, so once it is True every later Encode allocates and sends the
    ''' options block.
    ''' </summary>
    Private _OptionsSet As Boolean = False
    Private _OptionReturnCounty As Boolean
    Private _OptionReturnParsedAddressInformation As Boolean
    Private _OptionUseSecondaryAddress As Boolean
    Private _OriginalDP As String
    Private _OutAddressLine1 As String
    Private _OutAddressLine2 As String
    Private _OutAddressLine3 As String
    Private _OutCity As String
    Private _OutCityAbbreviation As String
    ''' <summary>
    ''' Clear overwrites these initializers when the constructor runs.
    ''' </summary>
    Private _OutCountry As String = ""
    Private _OutCountryCode As String = ""
    Private _OutCountyName As String = ""
    Private _OutFirm As String = ""
    Private _OutSecondaryAddressLine As String = ""
    Private _OutState As String
    Private _OutUrbanization As String
    Private _OutZIPCode As String
    Private _ParsedPMBDesignator As String
    Private _ParsedPMBNumber As String
    Private _ParsedPostDirectional As String
    Private _ParsedPreDirectional As String
    Private _ParsedPrimaryNumber As String
    Private _ParsedStreetName As String
    Private _ParsedSuffix As String
    Private _ParsedUnitDesignator As String
    Private _ParsedUnitNumber As String
    Private _POBOXOnlyFlag As String
    Private _RawAddressLine3 As String
    Private _RawAddressLine2 As String
    Private _RawAddressLine1 As String
    Private _RawCity As String
    Private _RawCountry As String
    Private _RawCountyName As String
    Private _RawFirm As String
    Private _RawParsedStreetName As String
    Private _RawParsedSuffix As String
    Private _RawParsedUnitDesignator As String
    Private _RawSecondaryAddressLine As String
    Private _RawUrbanization As String
    Private _RDI As String
    Private _RecordType As String
    Private _ReturnCode As EReturnCode
    ''' <summary>
    ''' Raw return value of EncodeAddressStdCall. It is stored before it is checked, so StatusCode
    ''' shows it even when Encode throws.
    ''' </summary>
    Private _StatusCode As Integer
    Private _StatusMessage As String
    Private _SuiteLinkFootnote As String
    Private _TimeZone As String
    Private _ZIP5ValidFlag As String
    ''' <summary>
    ''' The object whose Active flag is checked at construction and at the start of every Encode.
    ''' </summary>
    Private _ZF As ZIPFOURce
    Private _AcsAddressType As String
    Private _NcoaLinkQueryBusinessName As String
    Private _NcoaLinkQueryPrefixName As String
    Private _NcoaLinkQueryFirstName As String
    Private _NcoaLinkQueryMiddleName As String
    Private _NcoaLinkQueryLastName As String
    Private _NcoaLinkQuerySuffixName As String
    Private _NcoaLinkFootnote As String
    Private _AnkLinkFootnote As String
    Private _MoveType As String
    ''' <summary>
    ''' MinValue after Clear, and whenever the returned date is blank or does not parse.
    ''' </summary>
    Private _MoveEffectiveDate As DateTime
#End Region 'Private Variables


#Region "Dll Imports"

    ''' <summary>
    ''' The options are passed ByRef in the same packed 107-byte layout. Any nonzero result makes
    ''' SetZIPFOURceOptions throw.
    ''' </summary>
    <DllImport("ZIPFOURce.dll", EntryPoint:="SetZIPFOURceOptionsStdCall", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function SetZIPFOURceOptionsStdCall(ByRef EncodingOptionsPointer As TEncodingOptions) As Integer
    End Function

    ''' <summary>
    ''' Takes the address of the unmanaged TEncodingInformation block and
    ''' returns the status number that SetStatusAndRaiseException interprets.
    ''' </summary>
    <DllImport("ZIPFOURce.dll", EntryPoint:="EncodeAddressStdCall", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function EncodeAddressStdCall(ByVal Pointer As IntPtr) As Integer
    End Function

#End Region 'Dll Imports


#Region "Properties"

    ''' <summary>
    ''' The getter returns a copy of the structure, so changing options means building a
    ''' TEncodingOptions and assigning it whole. Assignment also sets _OptionsSet.
    ''' </summary>
    Public Property EncodingOptions() As TEncodingOptions
        Get
            Return _Options
        End Get
        Set(ByVal value As TEncodingOptions)
            _Options = value
            _OptionsSet = True
        End Set
    End Property

    ''' <summary>
    ''' Each IM setter keeps the first N characters and pads with ASCIINUL to exactly N, where N is
    ''' the byte length of the matching array: 2 here, then 6, 3 and 9. Left returns an empty string
    ''' for Nothing, so assigning Nothing empties the field.
    ''' </summary>
    Public Property IMBarcodeIdentifier() As String
        Get
            ' The IM getters return the text with the ASCIINUL padding removed.
            Return _IMBarcodeIdentifier.Replace(ASCIINUL, "")
        End Get
        Set(ByVal value As String)
            _IMBarcodeIdentifier = Microsoft.VisualBasic.Strings.Left(value, 2).PadRight(2, ASCIINUL)
        End Set
    End Property

    Public Property IMcustomerIdentifier() As String
        Get
            Return _IMCustomerIdentifier.Replace(ASCIINUL, "")
        End Get
        Set(ByVal value As String)
            _IMCustomerIdentifier = Microsoft.VisualBasic.Strings.Left(value, 6).PadRight(6, ASCIINUL)
        End Set
    End Property

    Public Property IMServiceTypeIdentifier() As String
        Get
            Return _IMServiceTypeIdentifier.Replace(ASCIINUL, "")
        End Get
        Set(ByVal value As String)
            _IMServiceTypeIdentifier = Microsoft.VisualBasic.Strings.Left(value, 3).PadRight(3, ASCIINUL)
        End Set
    End Property

    Public Property IMSequenceNumber() As String
        Get
            Return _IMSequenceNumber.Replace(ASCIINUL, "")
        End Get
        Set(ByVal value As String)
            _IMSequenceNumber = Microsoft.VisualBasic.Strings.Left(value, 9).PadRight(9, ASCIINUL)
        End Set
    End Property

    ''' <summary>
    ''' Clear resets this to False. When True, Encode allocates the county answer buffer, sends both
    ''' county sizes as MAXCITYLEN + 1 and reads both names back.
    ''' </summary>
    Public Property OptionReturnCounty() As Boolean
        Get
            Return _OptionReturnCounty
        End Get
        Set(ByVal value As Boolean)
            _OptionReturnCounty = value
        End Set
    End Property

    ''' <summary>
    ''' Clear resets this to False. Only when it is True does Encode copy the parsed street parts
    ''' out of the record.
    ''' </summary>
    Public Property OptionReturnParsedAddressInformation() As Boolean
        Get
            Return _OptionReturnParsedAddressInformation
        End Get
        Set(ByVal value As Boolean)
            _OptionReturnParsedAddressInformation = value
        End Set
    End Property

    ''' <summary>
    ''' Clear sets this to True. When it is False, Encode sends the secondary-line sizes as 0 and
    ''' skips reading the secondary results, so OutSecondaryAddressLine and RawSecondaryAddressLine
    ''' keep their earlier values.
    ''' </summary>
    Public Property OptionUseSecondaryAddress() As Boolean
        Get
            Return (_OptionUseSecondaryAddress)
        End Get
        Set(ByVal value As Boolean)
            _OptionUseSecondaryAddress = value
        End Set
    End Property

#Region "Database Setting Fields"
#Region "Input Fields"
    Public Property InFirm() As String
        Get
            Return _InFirm.Replace(ASCIINUL, "")
        End Get
        Set(ByVal value As String)
            ' Input setters keep at most the width and pad with ASCIINUL to width + 1. A
            ' 60-character firm becomes its first 50 characters plus one pad character, 51 in all,
            ' the length Encode copies into unmanaged memory.
            _InFirm = Microsoft.VisualBasic.Strings.Left(value, MAXADDRLEN).PadRight(MAXADDRLEN + 1, ASCIINUL)
        End Set
    End Property

    Public Property InName() As String
        Get
            Return _InName.Replace(ASCIINUL, "")
        End Get
        Set(ByVal value As String)
            _InName = Microsoft.VisualBasic.Strings.Left(value, MAXADDRLEN).PadRight(MAXADDRLEN + 1, ASCIINUL)
        End Set
    End Property

    Public Property InSecondaryAddressLine() As String
        Get
            Return _InSecondaryAddressLine.Replace(ASCIINUL, "")
        End Get
        Set(ByVal value As String)
            _InSecondaryAddressLine = Microsoft.VisualBasic.Strings.Left(value, MAXADDRLEN).PadRight(MAXADDRLEN + 1, ASCIINUL)
        End Set
    End Property
    Public Property InAddressLine3() As String
        Get
            Return _InAddressLine3.Replace(ASCIINUL, "")
        End Get
        Set(ByVal value As String)
            _InAddressLine3 = Microsoft.VisualBasic.Strings.Left(value, MAXADDRLEN).PadRight(MAXADDRLEN + 1, ASCIINUL)
        End Set
    End Property
    Public Property InAddressLine2() As String
        Get
            Return _InAddressLine2.Replace(ASCIINUL, "")
        End Get
        Set(ByVal value As String)
            _InAddressLine2 = Microsoft.VisualBasic.Strings.Left(value, MAXADDRLEN).PadRight(MAXADDRLEN + 1, ASCIINUL)
        End Set
    End Property
    Public Property InAddressLine1() As String
        Get
            Return _InAddressLine1.Replace(ASCIINUL, "")
        End Get
        Set(ByVal value As String)
            _InAddressLine1 = Microsoft.VisualBasic.Strings.Left(value, MAXADDRLEN).PadRight(MAXADDRLEN + 1, ASCIINUL)
        End Set
    End Property

    Public Property InUrbanization() As String
        Get
            Return _InUrbanization.Replace(ASCIINUL, "")
        End Get
        Set(ByVal value As String)
            ' Urbanization uses the city width: up to 28 characters plus one pad character.
            _InUrbanization = Microsoft.VisualBasic.Strings.Left(value, MAXCITYLEN).PadRight(MAXCITYLEN + 1, ASCIINUL)
        End Set
    End Property

    Public Property InCity() As String
        Get
            Return _InCity.Replace(ASCIINUL, "")
        End Get
        Set(ByVal value As String)
            _InCity = Microsoft.VisualBasic.Strings.Left(value, MAXCITYLEN).PadRight(MAXCITYLEN + 1, ASCIINUL)
        End Set
    End Property

    Public Property InState() As String
        Get
            Return _InState.Replace(ASCIINUL, "")
        End Get
        Set(ByVal value As String)
            ' A value such as "Texas" is cut to "Te" and padded to three characters.
            _InState = Microsoft.VisualBasic.Strings.Left(value, MAXSTLEN).PadRight(MAXSTLEN + 1, ASCIINUL)
        End Set
    End Property

    Public Property InZIPCode() As String
        Get
            Return _InZIPCode.Replace(ASCIINUL, "")
        End Get
        Set(ByVal value As String)
            ' Hyphens are removed before the cut, so "12345-6789" becomes "123456789" and is
            ' padded to 11 characters. Replace is called on value before Left, so assigning
            ' Nothing throws NullReferenceException here.
            _InZIPCode = Microsoft.VisualBasic.Strings.Left(value.Replace("-", ""), MAXZIPLEN).PadRight(MAXZIPLEN + 1, ASCIINUL)
        End Set
    End Property

    Public Property InCountry() As String
        Get
            Return _InCountry.Replace(ASCIINUL, "")
        End Get
        Set(ByVal value As String)
            ' Country input uses the address width, 50 characters plus one pad character.
            _InCountry = Microsoft.VisualBasic.Strings.Left(value, MAXADDRLEN).PadRight(MAXADDRLEN + 1, ASCIINUL)
        End Set
    End Property
    Public Property ListName() As String
        Get
            Return _ListName.Replace(ASCIINUL, "")
        End Get
        Set(ByVal value As String)
            ' Left caps the name at 254 characters, and padding brings it to 255.
            _ListName = Microsoft.VisualBasic.Strings.Left(value, MAXLISTNAMELEN).PadRight(MAXLISTNAMELEN + 1, ASCIINUL)
        End Set
    End Property

    Public Property InEmdp1() As String
        Get
            ' Returns the stored 19-character value with only whitespace trimmed. The ASCIINUL
            ' removal that the other input getters do is not applied here.
            Return _InEmdp1.Trim
        End Get
        Set(ByVal value As String)
            ' Exactly 19 characters, because Encode copies this value as 19 raw bytes with no
            ' terminator.
            _InEmdp1 = Microsoft.VisualBasic.Strings.Left(value, 19).PadRight(19, ASCIINUL)
        End Set
    End Property
    Public Property InEmdp2() As String
        Get
            Return _InEmdp2.Trim
        End Get
        Set(ByVal value As String)
            _InEmdp2 = Microsoft.VisualBasic.Strings.Left(value, 19).PadRight(19, ASCIINUL)
        End Set
    End Property

#End Region 'Input Fields


#Region "Output Fields"
    ' Classic Fields
    ' Address Fields
    Public ReadOnly Property OutAddressLine1() As String
        Get
            ' Output getters work on the full-width string Encode read from the buffer. Trim runs
            ' before ASCIINUL is removed, so it sees the padded buffer text; OutFirm and the
            ' NcoaLink getters do the two steps in the other order.
            Return _OutAddressLine1.Trim.Replace(ASCIINUL, "")
        End Get
    End Property

    Public ReadOnly Property OutAddressLine2() As String
        Get
            Return _OutAddressLine2.Trim.Replace(ASCIINUL, "")
        End Get
    End Property

    Public ReadOnly Property OutAddressLine3() As String
        Get
            Return _OutAddressLine3.Trim.Replace(ASCIINUL, "")
        End Get
    End Property

    Public ReadOnly Property OutCity() As String
        Get
            Return _OutCity.Trim.Replace(ASCIINUL, "")
        End Get
    End Property

    Public ReadOnly Property OutCityAbbreviation() As String
        Get
            Return _OutCityAbbreviation.Trim.Replace(ASCIINUL, "")
        End Get
    End Property

    Public ReadOnly Property OutCountry() As String
        Get
            Return _OutCountry.Trim.Replace(ASCIINUL, "")
        End Get
    End Property

    Public ReadOnly Property OutCountryCode() As String
        Get
            Return _OutCountryCode.Trim.Replace(ASCIINUL, "")
        End Get
    End Property

    ''' <summary>
    ''' Holds Clear's padding until an Encode run with OptionReturnCounty set reads a county name
    ''' back.
    ''' </summary>
    Public ReadOnly Property OutCountyName() As String
        Get
            Return _OutCountyName.Trim.Replace(ASCIINUL, "")
        End Get
    End Property

    Public ReadOnly Property OutFirm() As String
        Get
            ' ASCIINUL is removed first, so Trim then also reaches spaces that sat just before the
            ' padding.
            Return _OutFirm.Replace(ASCIINUL, "").Trim
        End Get
    End Property

    ''' <summary>
    ''' Encode does not refresh this value when OptionUseSecondaryAddress is False.
    ''' </summary>
    Public ReadOnly Property OutSecondaryAddressLine() As String
        Get
            Return _OutSecondaryAddressLine.Trim.Replace(ASCIINUL, "")
        End Get
    End Property

    Public ReadOnly Property OutState() As String
        Get
            Return _OutState.Trim.Replace(ASCIINUL, "")
        End Get
    End Property

    Public ReadOnly Property OutUrbanization() As String
        Get
            Return _OutUrbanization.Trim.Replace(ASCIINUL, "")
        End Get
    End Property

    Public ReadOnly Property OutZIPCode() As String
        Get
            Return _OutZIPCode.Trim.Replace(ASCIINUL, "")
        End Get
    End Property

    ' Parsed Fields
    Public ReadOnly Property ParsedPMBDesignator() As String
        Get
            ' Parsed getters only Trim. Their values stay empty after Clear unless Encode runs
            ' with OptionReturnParsedAddressInformation set.
            Return _ParsedPMBDesignator.Trim
        End Get
    End Property

    Public ReadOnly Property ParsedPMBNumber() As String
        Get
            Return _ParsedPMBNumber.Trim
        End Get
    End Property

    Public ReadOnly Property ParsedPostDirectional() As String
        Get
            Return _ParsedPostDirectional.Trim
        End Get
    End Property

    Public ReadOnly Property ParsedPreDirectional() As String
        Get
            Return _ParsedPreDirectional.Trim
        End Get
    End Property

    ''' <summary>
    ''' GetStringFromByteArray builds this value and stops at the first zero byte. The other parsed
    ''' parts are decoded at their full array length.
    ''' </summary>
    Public ReadOnly Property ParsedPrimaryNumber() As String
        Get
            Return _ParsedPrimaryNumber.Trim
        End Get
    End Property

    Public ReadOnly Property ParsedStreetName() As String
        Get
            Return _ParsedStreetName.Trim
        End Get
    End Property

    Public ReadOnly Property ParsedSuffix() As String
        Get
            Return _ParsedSuffix.Trim
        End Get
    End Property

    Public ReadOnly Property ParsedUnitDesignator() As String
        Get
            Return _ParsedUnitDesignator.Trim
        End Get
    End Property

    Public ReadOnly Property ParsedUnitNumber() As String
        Get
            Return _ParsedUnitNumber.Trim
        End Get
    End Property

    ' Raw Address Lines
    Public ReadOnly Property RawAddressLine1() As String
        Get
            ' Raw values come from the unprefixed pointer fields (Firm, AddressLine1, City,
            ' Country and so on). Every successful Encode reads them back at full width.
            Return _RawAddressLine1.Trim.Replace(ASCIINUL, "")
        End Get
    End Property

    Public ReadOnly Property RawAddressLine2() As String
        Get
            Return _RawAddressLine2.Trim.Replace(ASCIINUL, "")
        End Get
    End Property
    Public ReadOnly Property RawAddressLine3() As String
        Get
            Return _RawAddressLine3.Trim.Replace(ASCIINUL, "")
        End Get
    End Property

    Public ReadOnly Property RawCity() As String
        Get
            Return _RawCity.Trim.Replace(ASCIINUL, "")
        End Get
    End Property

    Public ReadOnly Property RawCountry() As String
        Get
            Return _RawCountry.Trim.Replace(ASCIINUL, "")
        End Get
    End Property

    ''' <summary>
    ''' Refreshed only by an Encode run with OptionReturnCounty True.
    ''' </summary>
    Public ReadOnly Property RawCountyName() As String
        Get
            Return _RawCountyName.Trim.Replace(ASCIINUL, "")
        End Get
    End Property

    Public ReadOnly Property RawFirm() As String
        Get
            Return _RawFirm.Trim.Replace(ASCIINUL, "")
        End Get
    End Property

    ''' <summary>
    ''' Taken from the record's StreetName, Suffix and UnitDesignator arrays, the counterparts of
    ''' the Answer arrays behind ParsedStreetName, ParsedSuffix and ParsedUnitDesignator.
    ''' </summary>
    Public ReadOnly Property RawParsedStreetName() As String
        Get
            Return _RawParsedStreetName.Trim
        End Get
    End Property

    Public ReadOnly Property RawParsedSuffix() As String
        Get
            Return _RawParsedSuffix.Trim
        End Get
    End Property

    Public ReadOnly Property RawParsedUnitDesignator() As String
        Get
            Return _RawParsedUnitDesignator.Trim
        End Get
    End Property

    ''' <summary>
    ''' Refreshed only by an Encode run with OptionUseSecondaryAddress True.
    ''' </summary>
    Public ReadOnly Property RawSecondaryAddressLine() As String
        Get
            Return _RawSecondaryAddressLine.Trim.Replace(ASCIINUL, "")
        End Get
    End Property

    Public ReadOnly Property RawUrbanization() As String
        Get
            Return _RawUrbanization.Trim.Replace(ASCIINUL, "")
        End Get
    End Property

#End Region 'Output Fields
#End Region 'Database Setting Fields

#Region "Info Codes"
    ''' <summary>
    ''' NcoaLink getters remove ASCIINUL before trimming. Every successful Encode reads the name
    ''' buffers back at 51 characters.
    ''' </summary>
    Public ReadOnly Property NcoaLinkQueryBusinessName() As String
        Get
            Return _NcoaLinkQueryBusinessName.Replace(ASCIINUL, "").Trim
        End Get
    End Property
    Public ReadOnly Property NcoaLinkQueryPrefixName() As String
        Get
            Return _NcoaLinkQueryPrefixName.Replace(ASCIINUL, "").Trim
        End Get
    End Property
    Public ReadOnly Property NcoaLinkQueryFirstName() As String
        Get
            Return _NcoaLinkQueryFirstName.Replace(ASCIINUL, "").Trim
        End Get
    End Property
    Public ReadOnly Property NcoaLinkQueryMiddleName() As String
        Get
            Return _NcoaLinkQueryMiddleName.Replace(ASCIINUL, "").Trim
        End Get
    End Property
    Public ReadOnly Property NcoaLinkQueryLastName() As String
        Get
            Return _NcoaLinkQueryLastName.Replace(ASCIINUL, "").Trim
        End Get
    End Property
    Public ReadOnly Property NcoaLinkQuerySuffixName() As String
        Get
            Return _NcoaLinkQuerySuffixName.Replace(ASCIINUL, "").Trim
        End Get
    End Property
    ''' <summary>
    ''' One character that Encode produces with Chr from the record byte.
    ''' </summary>
    Public ReadOnly Property AcsAddressType() As String
        Get
            Return _AcsAddressType.Replace(ASCIINUL, "").Trim
        End Get
    End Property
    Public ReadOnly Property NcoaLinkFootnote() As String
        Get
            Return _NcoaLinkFootnote.Replace(ASCIINUL, "").Trim
        End Get
    End Property
    Public ReadOnly Property AnkLinkFootnote() As String
        Get
            Return _AnkLinkFootnote.Replace(ASCIINUL, "").Trim
        End Get
    End Property
    Public ReadOnly Property MoveType() As String
        Get
            Return _MoveType.Replace(ASCIINUL, "").Trim
        End Get
    End Property
    Public ReadOnly Property MoveEffectiveDate() As DateTime
        Get
            Return _MoveEffectiveDate
        End Get
    End Property
    ''' <summary>
    ''' Flag and indicator getters only Trim a one-character string made by Chr. A space byte
    ''' therefore reads as empty, while a zero or other control byte comes back as one character.
    ''' </summary>
    Public ReadOnly Property ZIP5ValidFlag() As String
        Get
            Return _ZIP5ValidFlag.Trim
        End Get
    End Property
    Public ReadOnly Property POBOXOnlyFlag() As String
        Get
            Return _POBOXOnlyFlag.Trim
        End Get
    End Property
    Public ReadOnly Property DPVPBSAIndicator() As String
        Get
            Return _DPVPBSAIndicator.Trim
        End Get
    End Property
    Public ReadOnly Property DPVNSLIndicator() As String
        Get
            Return _DPVNSLIndicator.Trim
        End Get
    End Property
    Public ReadOnly Property DPVDNAIndicator() As String
        Get
            Return _DPVDNAIndicator.Trim
        End Get
    End Property
    Public ReadOnly Property DPVPOBoxThrowback() As String
        Get
            Return _DPVPOBoxThrowback.Trim
        End Get
    End Property
    Public ReadOnly Property DPVNDDIndicator() As String
        Get
            Return _DPVNDDIndicator.Trim
        End Get
    End Property
    Public ReadOnly Property DPVNDDMonIndicator() As String
        Get
            Return _DPVNDDMonIndicator.Trim
        End Get
    End Property
    Public ReadOnly Property DPVNDDTueIndicator() As String
        Get
            Return _DPVNDDTueIndicator.Trim
        End Get
    End Property
    Public ReadOnly Property DPVNDDWedIndicator() As String
        Get
            Return _DPVNDDWedIndicator.Trim
        End Get
    End Property
    Public ReadOnly Property DPVNDDThuIndicator() As String
        Get
            Return _DPVNDDThuIndicator.Trim
        End Get
    End Property
    Public ReadOnly Property DPVNDDFriIndicator() As String
        Get
            Return _DPVNDDFriIndicator.Trim
        End Get
    End Property
    Public ReadOnly Property DPVNDDSatIndicator() As String
        Get
            Return _DPVNDDSatIndicator.Trim
        End Get
    End Property
    Public ReadOnly Property DPVNDDSunIndicator() As String
        Get
            Return _DPVNDDSunIndicator.Trim
        End Get
    End Property
    ''' <summary>
    ''' Keeps the previous record's value when the returned code is blank.
    ''' </summary>
    Public ReadOnly Property DPVNSRC() As EDpvNsrc
        Get
            Return _DPVNSRC
        End Get
    End Property

    Public ReadOnly Property DPVEnhancedCode() As String
        Get
            Return _DPVEnhancedCode.Trim
        End Get
    End Property

    Public ReadOnly Property DPVDrop() As String
        Get
            Return _DPVDrop.Trim
        End Get
    End Property
    Public ReadOnly Property OriginalDP() As String
        Get
            Return _OriginalDP.Replace(ASCIINUL, "").Trim
        End Get
    End Property

    Public ReadOnly Property AreaCode() As String
        Get
            Return _AreaCode.Trim.Replace(ASCIINUL, "")
        End Get
    End Property

    Public ReadOnly Property CarrierRoute() As String
        Get
            Return _CarrierRoute.Trim.Replace(ASCIINUL, "")
        End Get
    End Property

    Public ReadOnly Property CheckDigit() As String
        Get
            Return _CheckDigit.Trim.Replace(ASCIINUL, "")
        End Get
    End Property

    Public ReadOnly Property CongressionalDistrict() As String
        Get
            Return _CongressionalDistrict.Trim.Replace(ASCIINUL, "")
        End Get
    End Property


    Public ReadOnly Property DayLightSavingsIndicator() As Boolean
        Get
            Return _DayLightSavingsIndicator
        End Get
    End Property

    Public ReadOnly Property DeliveryPoint() As String
        Get
            Return _DeliveryPoint.Trim.Replace(ASCIINUL, "")
        End Get
    End Property

    Public ReadOnly Property DPV() As String
        Get
            Return _DPV.Trim
        End Get
    End Property

    Public ReadOnly Property DPVCMRA() As String
        Get
            Return _DPVCMRA.Trim
        End Get
    End Property

    Public ReadOnly Property DPVDisabled() As Boolean
        Get
            Return _DPVDisabled
        End Get
    End Property

    Public ReadOnly Property DPVFootnotes() As String
        Get
            Return _DPVFootnotes.Trim
        End Get
    End Property

    Public ReadOnly Property DPVFP() As String
        Get
            Return _DPVFP.Trim
        End Get
    End Property

    Public ReadOnly Property DPVNoStat() As String
        Get
            Return _DPVNoStat.Trim
        End Get
    End Property

    Public ReadOnly Property DPVVacant() As String
        Get
            Return _DPVVacant.Trim
        End Get
    End Property

    Public ReadOnly Property EncodingInformationSize() As Integer
        Get
            ' This is the number of bytes the marshaller writes for the structure, and the size
            ' of the block that Encode allocates when it exceeds ENCODESIZE (1982).
            Return Marshal.SizeOf(_EncodingInformation)
        End Get
    End Property

    ''' <summary>
    ''' Packed size of the options structure: 107 bytes, the same number Encode allocates for the
    ''' options block.
    ''' </summary>
    Public ReadOnly Property EncodingOptionsSize() As Integer
        Get
            Return Marshal.SizeOf(_Options)
        End Get
    End Property

    Public ReadOnly Property EnhancedLineOfTravel() As String
        Get
            Return _EnhancedLineOfTravel.Trim.Replace(ASCIINUL, "")
        End Get
    End Property

    Public ReadOnly Property FinanceNumber() As String
        Get
            Return _FinanceNumber.Trim.Replace(ASCIINUL, "")
        End Get
    End Property

    Public ReadOnly Property FIPSCountyCode() As String
        Get
            Return _FIPSCountyCode.Trim.Replace(ASCIINUL, "")
        End Get
    End Property

    ''' <summary>
    ''' Removes ASCIINUL and every space, so codes returned as "AA BB" come back as "AABB".
    ''' </summary>
    Public ReadOnly Property Footnotes() As String
        Get
            Return _Footnotes.Trim.Replace(ASCIINUL, "").Replace(" ", "")
        End Get
    End Property

    Public ReadOnly Property IMCharacterString() As String
        Get
            Return _IMCharacterString.Trim.Replace(ASCIINUL, "")
        End Get
    End Property

    Public ReadOnly Property IMDataPayload() As String
        Get
            Return _IMDataPayLoad.Trim.Replace(ASCIINUL, "")
        End Get
    End Property

    Public ReadOnly Property GeoCoded() As Boolean
        Get
            Return _GeoCoded
        End Get
    End Property

    Public ReadOnly Property LACSIndicator() As String
        Get
            Return _LACSIndicator.Trim.Replace(ASCIINUL, "")
        End Get
    End Property

    Public ReadOnly Property LACSLinkDisabled() As Boolean
        Get
            Return _LACSLinkDisabled
        End Get
    End Property

    Public ReadOnly Property LACSLinkFootnote() As String
        Get
            Return _LACSLinkFootnote.Trim
        End Get
    End Property

    Public ReadOnly Property LACSLinkIndicator() As String
        Get
            Return _LACSLinkIndicator.Trim
        End Get
    End Property

    Public ReadOnly Property Latitude() As Double
        Get
            Return _Latitude
        End Get
    End Property

    Public ReadOnly Property Longitude() As Double
        Get
            Return _Longitude
        End Get
    End Property

    Public ReadOnly Property RDI() As String
        Get
            Return _RDI.Trim
        End Get
    End Property

    Public ReadOnly Property RecordType() As String
        Get
            Return _RecordType.Trim.Replace(ASCIINUL, "")
        End Get
    End Property

    ''' <summary>
    ''' Set by each successful Encode and not reset by Clear, so after a failed call it still shows
    ''' the previous record's code.
    ''' </summary>
    Public ReadOnly Property ReturnCode() As EReturnCode
        Get
            Return _ReturnCode
        End Get
    End Property

    ''' <summary>
    ''' Set by every Encode, including calls that throw; Clear resets it to 0.
    ''' </summary>
    Public ReadOnly Property StatusCode() As Integer
        Get
            Return _StatusCode
        End Get
    End Property

    ''' <summary>
    ''' Holds the label SetStatusAndRaiseException chose for the last status. When Encode throws,
    ''' the exception message is the same label.
    ''' </summary>
    Public ReadOnly Property StatusMessage() As String
        Get
            Return _StatusMessage.Trim
        End Get
    End Property

    Public ReadOnly Property SuiteLinkFootnote() As String
        Get
            Return _SuiteLinkFootnote.Trim.Replace(ASCIINUL, "")
        End Get
    End Property

    Public ReadOnly Property TimeZone() As String
        Get
            Return _TimeZone.Trim.Replace(ASCIINUL, "")
        End Get
    End Property

#End Region 'Info Codes
#End Region 'Properties


#Region "Constructor and Method"
    Public Sub New(ZF As ZIPFOURce)
        ' _ZF must be assigned before CheckOpenStatus runs, because that check reads the field and
        ' not its argument. Clear then gives every string field a sized starting value, so the
        ' getters never run on Nothing.
        _ZF = ZF

        CheckOpenStatus(_ZF)
        Clear()
    End Sub

    ''' <summary>
    ''' Resets inputs, outputs and codes for the next record. It also resets
    ''' OptionUseSecondaryAddress to True and OptionReturnCounty and
    ''' OptionReturnParsedAddressInformation to False, so those options must be set again after
    ''' every Clear. EncodingOptions and ReturnCode are left as they are.
    ''' </summary>
    Public Sub Clear()
        ' Each string is padded to the length its buffer or byte array is marshalled at, so
        ' StringToHGlobalAnsi and ASCII.GetBytes in Encode produce blocks of the right size. The
        ' persistent _EncodingInformation is not touched.
        _AreaCode = "".PadRight(AREACODELEN, ASCIINUL)
        _CarrierRoute = "".PadRight(4, ASCIINUL)
        ' Values that Encode later builds with Chr from single-byte fields start here as one
        ' ASCIINUL character or as an empty string.
        _CheckDigit = ASCIINUL
        _CongressionalDistrict = ASCIINUL & ASCIINUL
        _DayLightSavingsIndicator = False
        _DeliveryPoint = ASCIINUL & ASCIINUL
        _DPV = ""
        _DPVCMRA = ""
        _DPVDisabled = False
        _DPVFootnotes = ""
        _DPVFP = ""
        _DPVNoStat = ""
        _DPVVacant = ""
        _EnhancedLineOfTravel = "".PadRight(5, ASCIINUL)
        _FinanceNumber = ""
        _FIPSCountyCode = "".PadRight(3, ASCIINUL)
        _Footnotes = "".PadRight(100, ASCIINUL)
        _IMBarcodeIdentifier = "".PadRight(2, ASCIINUL)
        _IMCharacterString = "".PadRight(65, ASCIINUL)
        _IMCustomerIdentifier = "".PadRight(6, ASCIINUL)
        _IMDataPayLoad = "".PadRight(31, ASCIINUL)
        _IMServiceTypeIdentifier = "".PadRight(3, ASCIINUL)
        _IMSequenceNumber = "".PadRight(9, ASCIINUL)
        _GeoCoded = False
        ' In and Out strings are width + 1: 51 for address lines, 29 for city and urbanization, 3
        ' for state and 11 for ZIP.
        _InAddressLine1 = "".PadRight(MAXADDRLEN + 1, ASCIINUL)
        _InAddressLine2 = "".PadRight(MAXADDRLEN + 1, ASCIINUL)
        _InAddressLine3 = "".PadRight(MAXADDRLEN + 1, ASCIINUL)
        _InCity = "".PadRight(MAXCITYLEN + 1, ASCIINUL)
        _InCountry = "".PadRight(MAXADDRLEN + 1, ASCIINUL)
        _InFirm = "".PadRight(MAXADDRLEN + 1, ASCIINUL)
        _InName = "".PadRight(MAXADDRLEN + 1, ASCIINUL)
        _InSecondaryAddressLine = "".PadRight(MAXADDRLEN + 1, ASCIINUL)
        _InState = "".PadRight(MAXSTLEN + 1, ASCIINUL)
        _InUrbanization = "".PadRight(MAXCITYLEN + 1, ASCIINUL)
        _InZIPCode = "".PadRight(MAXZIPLEN + 1, ASCIINUL)
        _InEmdp1 = "".PadRight(19, ASCIINUL)
        _InEmdp2 = "".PadRight(19, ASCIINUL)
        _LACSIndicator = ASCIINUL
        _LACSLinkDisabled = False
        _LACSLinkFootnote = ""
        _LACSLinkIndicator = ""
        _Latitude = 0
        _ListName = "".PadRight(MAXLISTNAMELEN + 1, ASCIINUL)
        _Longitude = 0


        _AcsAddressType = ""
        _NcoaLinkQueryBusinessName = "".PadRight(MAXADDRLEN + 1, ASCIINUL)
        _NcoaLinkQueryPrefixName = "".PadRight(MAXADDRLEN + 1, ASCIINUL)
        _NcoaLinkQueryFirstName = "".PadRight(MAXADDRLEN + 1, ASCIINUL)
        _NcoaLinkQueryMiddleName = "".PadRight(MAXADDRLEN + 1, ASCIINUL)
        _NcoaLinkQueryLastName = "".PadRight(MAXADDRLEN + 1, ASCIINUL)
        _NcoaLinkQuerySuffixName = "".PadRight(MAXADDRLEN + 1, ASCIINUL)
        _NcoaLinkFootnote = ""
        _AnkLinkFootnote = ""
        _MoveType = ""
        _MoveEffectiveDate = DateTime.MinValue
        _OptionUseSecondaryAddress = True
        _OptionReturnCounty = False
        _OptionReturnParsedAddressInformation = False
        _OutAddressLine1 = "".PadRight(MAXADDRLEN + 1, ASCIINUL)
        _OutAddressLine2 = "".PadRight(MAXADDRLEN + 1, ASCIINUL)
        _OutAddressLine3 = "".PadRight(MAXADDRLEN + 1, ASCIINUL)
        _OutCity = "".PadRight(MAXCITYLEN + 1, ASCIINUL)
        _OutCityAbbreviation = "".PadRight(MAXABCITYLEN + 1, ASCIINUL)
        _OutCountry = "".PadRight(MAXADDRLEN + 1, ASCIINUL)
        _OutCountryCode = ASCIINUL & ASCIINUL
        _OutCountyName = "".PadRight(MAXCITYLEN + 1, ASCIINUL)
        _OutFirm = "".PadRight(MAXADDRLEN + 1, ASCIINUL)
        _OutSecondaryAddressLine = "".PadRight(MAXADDRLEN + 1, ASCIINUL)
        _OutState = "".PadRight(MAXSTLEN + 1, ASCIINUL)
        _OutUrbanization = "".PadRight(MAXCITYLEN + 1, ASCIINUL)
        _OutZIPCode = "".PadRight(MAXZIPLEN + 1, ASCIINUL)
        _ParsedPMBDesignator = ""
        _ParsedPMBNumber = ""
        _ParsedPostDirectional = ""
        _ParsedPreDirectional = ""
        _ParsedPrimaryNumber = ""
        _ParsedStreetName = ""
        _ParsedSuffix = ""
        _ParsedUnitDesignator = ""
        _ParsedUnitNumber = ""
        _RawAddressLine1 = "".PadRight(MAXADDRLEN + 1, ASCIINUL)
        _RawAddressLine2 = "".PadRight(MAXADDRLEN + 1, ASCIINUL)
        _RawAddressLine3 = "".PadRight(MAXADDRLEN + 1, ASCIINUL)
        _RawCity = "".PadRight(MAXCITYLEN + 1, ASCIINUL)
        _RawCountyName = "".PadRight(MAXCITYLEN + 1, ASCIINUL)
        _RawCountry = "".PadRight(MAXADDRLEN + 1, ASCIINUL)
        _RawFirm = "".PadRight(MAXADDRLEN + 1, ASCIINUL)
        _RawParsedStreetName = ""
        _RawSecondaryAddressLine = "".PadRight(MAXADDRLEN + 1, ASCIINUL)
        _RawParsedSuffix = ""
        _RawParsedUnitDesignator = ""
        _RawUrbanization = "".PadRight(MAXCITYLEN + 1, ASCIINUL)
        _RDI = ""
        _StatusCode = 0
        _StatusMessage = ""
        _SuiteLinkFootnote = ""
        _RecordType = ASCIINUL
        _TimeZone = "".PadRight(TIMEZONELEN, ASCIINUL)
        _ZIP5ValidFlag = ""
        _POBOXOnlyFlag = ""
        _DPVPBSAIndicator = ""
        _DPVNSLIndicator = ""
        _DPVDNAIndicator = ""
        _DPVPOBoxThrowback = ""
        _DPVNDDIndicator = ""
        _DPVNDDMonIndicator = ""
        _DPVNDDTueIndicator = ""
        _DPVNDDWedIndicator = ""
        _DPVNDDThuIndicator = ""
        _DPVNDDFriIndicator = ""
        _DPVNDDSatIndicator = ""
        _DPVNDDSunIndicator = ""
        _DPVEnhancedCode = ""
        _DPVDrop = ""
        _OriginalDP = "".PadRight(2, ASCIINUL)
        ' Nothing for an enum is 0, a value that matches no EDpvNsrc member.
        _DPVNSRC = Nothing
    End Sub


    ''' <summary>
    ''' Synchronized locks on this instance, so concurrent Encode calls on one object run one after
    ''' another. Clear and the property setters take no lock.
    ''' </summary>
    <MethodImpl(MethodImplOptions.Synchronized)> Public Sub Encode()
        ' Every pointer local starts as IntPtr.Zero, and FreeHGlobal does nothing for zero. The
        ' Finally can therefore free all of them even if an exception stops allocation partway
        ' through.
        Dim EncodingInformationPointer As IntPtr
        Dim IntPtrInAddressLine1 As IntPtr
        Dim IntPtrInAddressLine2 As IntPtr
        Dim IntPtrInAddressLine3 As IntPtr
        Dim IntPtrInCity As IntPtr
        Dim IntPtrInCountry As IntPtr
        Dim IntPtrInFirm As IntPtr
        Dim IntPtrInName As IntPtr
        Dim IntPtrInSecondaryAddressLine As IntPtr
        Dim IntPtrInState As IntPtr
        Dim IntPtrInUrbanization As IntPtr
        Dim IntPtrInZIPCode As IntPtr
        Dim IntPtrListName As IntPtr
        Dim IntPtrEncodingOptions As IntPtr
        Dim IntPtrOutAddressLine1 As IntPtr
        Dim IntPtrOutAddressLine2 As IntPtr
        Dim IntPtrOutAddressLine3 As IntPtr
        Dim IntPtrOutCity As IntPtr
        Dim IntPtrOutCityAbbreviation As IntPtr
        Dim IntPtrOutCountyName As IntPtr
        Dim IntPtrOutCountry As IntPtr
        Dim IntPtrOutFirm As IntPtr
        Dim IntPtrOutSecondaryAddressLine As IntPtr
        Dim IntPtrOutState As IntPtr
        Dim IntPtrOutUrbanization As IntPtr
        Dim IntPtrOutZIPCode As IntPtr
        Dim IntPtrRawFirm As IntPtr
        Dim IntPtrRawSecondaryAddressLine As IntPtr
        Dim IntPtrRawAddressLine3 As IntPtr
        Dim IntPtrRawAddressLine2 As IntPtr
        Dim IntPtrRawAddressLine1 As IntPtr
        Dim IntPtrRawUrbanization As IntPtr
        Dim IntPtrRawCity As IntPtr
        Dim IntPtrRawCountyName As IntPtr
        Dim IntPtrRawCountry As IntPtr
        Dim IntPtrNcoaLinkQueryBusinessName As IntPtr
        Dim IntPtrNcoaLinkQueryPrefixName As IntPtr
        Dim IntPtrNcoaLinkQueryFirstName As IntPtr
        Dim IntPtrNcoaLinkQueryMiddleName As IntPtr
        Dim IntPtrNcoaLinkQueryLastName As IntPtr
        Dim IntPtrNcoaLinkQuerySuffixName As IntPtr
        Try
            ' Throws before anything is allocated if the shared object is not Active.
            CheckOpenStatus(_ZF)

            ' StringToHGlobalAnsi makes an ANSI copy with a terminating zero. A 51-character line
            ' of single-byte characters gives a 52-byte block, one more than the 51 later sent as
            ' its size.
            IntPtrInAddressLine1 = Marshal.StringToHGlobalAnsi(_InAddressLine1)
            IntPtrInAddressLine2 = Marshal.StringToHGlobalAnsi(_InAddressLine2)
            IntPtrInAddressLine3 = Marshal.StringToHGlobalAnsi(_InAddressLine3)
            IntPtrInCity = Marshal.StringToHGlobalAnsi(_InCity)
            IntPtrInCountry = Marshal.StringToHGlobalAnsi(_InCountry)
            IntPtrInFirm = Marshal.StringToHGlobalAnsi(_InFirm)
            IntPtrInName = Marshal.StringToHGlobalAnsi(_InName)
            IntPtrListName = Marshal.StringToHGlobalAnsi(_ListName)

            ' With the secondary line off, both secondary sizes are sent as 0, and no In or Answer
            ' secondary buffer is allocated in this call, so their pointers are sent as zero. The
            ' raw secondary buffer is allocated before either branch stores its pointer.
            IntPtrRawSecondaryAddressLine = Marshal.StringToHGlobalAnsi(_RawSecondaryAddressLine)
            If _OptionUseSecondaryAddress Then
                IntPtrInSecondaryAddressLine = Marshal.StringToHGlobalAnsi(_InSecondaryAddressLine)
                _EncodingInformation.InSecondaryAddressLine = IntPtrInSecondaryAddressLine
                IntPtrOutSecondaryAddressLine = Marshal.StringToHGlobalAnsi(_OutSecondaryAddressLine)
                _EncodingInformation.AnswerSecondaryAddressLine = IntPtrOutSecondaryAddressLine
                ' Secondary buffers are sent as MAXADDRLEN + 1 = 51 bytes, the length
                ' _OutSecondaryAddressLine and _RawSecondaryAddressLine are padded to.
                _EncodingInformation.AnswerSecondaryAddressLineSize = MAXADDRLEN + 1
                _EncodingInformation.SecondaryAddressLine = IntPtrRawSecondaryAddressLine
                _EncodingInformation.SecondaryAddressLineSize = MAXADDRLEN + 1
            Else
                _EncodingInformation.InSecondaryAddressLine = IntPtrInSecondaryAddressLine
                _EncodingInformation.AnswerSecondaryAddressLine = IntPtrOutSecondaryAddressLine
                _EncodingInformation.AnswerSecondaryAddressLineSize = 0
                _EncodingInformation.SecondaryAddressLine = IntPtrRawSecondaryAddressLine
                _EncodingInformation.SecondaryAddressLineSize = 0
            End If

            IntPtrInState = Marshal.StringToHGlobalAnsi(_InState)
            IntPtrInUrbanization = Marshal.StringToHGlobalAnsi(_InUrbanization)
            IntPtrInZIPCode = Marshal.StringToHGlobalAnsi(_InZIPCode)

            'If Assigned Set MemblockEncodingOptions
            If _OptionsSet Then

                ' 107 is the packed size of TEncodingOptions: 30 one-byte flags, a four-byte
                ' integer, 18 + 16 + 16 identifier bytes, the byte and integer fields that end at
                ' offset 99, and 7 reserved bytes.
                Dim SizeOfEncodingOptions As Integer = 107
                IntPtrEncodingOptions = Marshal.AllocHGlobal(SizeOfEncodingOptions)
                ' Marshals the current _Options into the block; the engine reaches it through the
                ' EncodingOptions pointer stored below.
                Marshal.StructureToPtr(_Options, IntPtrEncodingOptions, True)
            End If

            ' Output buffers are copies of the current Out strings, so each is the string's length
            ' plus a terminator. Their starting contents are Clear's padding or the last record's
            ' results, which is why Clear runs between records.
            IntPtrOutAddressLine1 = Marshal.StringToHGlobalAnsi(_OutAddressLine1)
            IntPtrOutAddressLine2 = Marshal.StringToHGlobalAnsi(_OutAddressLine2)
            IntPtrOutAddressLine3 = Marshal.StringToHGlobalAnsi(_OutAddressLine3)
            IntPtrOutCity = Marshal.StringToHGlobalAnsi(_OutCity)
            IntPtrOutCityAbbreviation = Marshal.StringToHGlobalAnsi(_OutCityAbbreviation)
            IntPtrOutCountry = Marshal.StringToHGlobalAnsi(_OutCountry)
            ' The county answer buffer exists only with OptionReturnCounty set. Otherwise
            ' IntPtrOutCountyName stays zero and a size of 0 goes out.
            If _OptionReturnCounty Then
                IntPtrOutCountyName = Marshal.StringToHGlobalAnsi(_OutCountyName)
                _EncodingInformation.AnswerCountyNameSize = MAXCITYLEN + 1
            Else
                _EncodingInformation.AnswerCountyNameSize = 0
            End If

            IntPtrOutFirm = Marshal.StringToHGlobalAnsi(_OutFirm)
            IntPtrOutState = Marshal.StringToHGlobalAnsi(_OutState)
            IntPtrOutUrbanization = Marshal.StringToHGlobalAnsi(_OutUrbanization)
            IntPtrOutZIPCode = Marshal.StringToHGlobalAnsi(_OutZIPCode)

            ' Raw buffers are allocated on every call, including the raw county buffer when its
            ' size is sent as 0.
            IntPtrRawFirm = Marshal.StringToHGlobalAnsi(_RawFirm)
            IntPtrRawAddressLine3 = Marshal.StringToHGlobalAnsi(_RawAddressLine3)
            IntPtrRawAddressLine2 = Marshal.StringToHGlobalAnsi(_RawAddressLine2)
            IntPtrRawAddressLine1 = Marshal.StringToHGlobalAnsi(_RawAddressLine1)
            IntPtrRawUrbanization = Marshal.StringToHGlobalAnsi(_RawUrbanization)
            IntPtrRawCity = Marshal.StringToHGlobalAnsi(_RawCity)
            IntPtrRawCountyName = Marshal.StringToHGlobalAnsi(_RawCountyName)
            IntPtrRawCountry = Marshal.StringToHGlobalAnsi(_RawCountry)

            IntPtrNcoaLinkQueryBusinessName = Marshal.StringToHGlobalAnsi(_NcoaLinkQueryBusinessName)
            IntPtrNcoaLinkQueryPrefixName = Marshal.StringToHGlobalAnsi(_NcoaLinkQueryPrefixName)
            IntPtrNcoaLinkQueryFirstName = Marshal.StringToHGlobalAnsi(_NcoaLinkQueryFirstName)
            IntPtrNcoaLinkQueryMiddleName = Marshal.StringToHGlobalAnsi(_NcoaLinkQueryMiddleName)
            IntPtrNcoaLinkQueryLastName = Marshal.StringToHGlobalAnsi(_NcoaLinkQueryLastName)
            IntPtrNcoaLinkQuerySuffixName = Marshal.StringToHGlobalAnsi(_NcoaLinkQuerySuffixName)

            ' Copies every pointer and size into the persistent record. Fields not named here keep
            ' their values from the last read-back or from the constructor.
            With _EncodingInformation
                .EncodingOptions = IntPtrEncodingOptions
                .ListName = IntPtrListName
                ' GetBytes on the padded strings yields arrays of exactly 2, 3, 6 and 9 bytes,
                ' replacing the arrays the constructor sized.
                .IMBBarcodeIdentifier = System.Text.Encoding.ASCII.GetBytes(_IMBarcodeIdentifier)
                .IMServiceTypeIdentifier = System.Text.Encoding.ASCII.GetBytes(_IMServiceTypeIdentifier)
                .IMCustomerIdentifier = System.Text.Encoding.ASCII.GetBytes(_IMCustomerIdentifier)
                .IMSequenceNumber = System.Text.Encoding.ASCII.GetBytes(_IMSequenceNumber)
                .InAddressLine1 = IntPtrInAddressLine1
                .InAddressLine2 = IntPtrInAddressLine2
                .InAddressLine3 = IntPtrInAddressLine3
                .InCity = IntPtrInCity
                .InCountry = IntPtrInCountry
                .InFirm = IntPtrInFirm
                .InName = IntPtrInName
                .InState = IntPtrInState
                .InUrbanization = IntPtrInUrbanization
                .InZIPCode = IntPtrInZIPCode
                ' Each EMDP field is sent as 19 bytes, the full padded value.
                .InEmdp1 = System.Text.Encoding.ASCII.GetBytes(_InEmdp1)
                .InEmdp2 = System.Text.Encoding.ASCII.GetBytes(_InEmdp2)
                ' Each size equals the padded length of the string its buffer was copied from: 51
                ' for address lines, 29 for city, 14 for the city abbreviation, 3 for state and 11
                ' for ZIP.
                .AnswerAddressLine1 = IntPtrOutAddressLine1
                .AnswerAddressLine1Size = MAXADDRLEN + 1
                .AnswerAddressLine2 = IntPtrOutAddressLine2
                .AnswerAddressLine2Size = MAXADDRLEN + 1
                .AnswerAddressLine3 = IntPtrOutAddressLine3
                .AnswerAddressLine3Size = MAXADDRLEN + 1
                .AnswerCity = IntPtrOutCity
                .AnswerCitySize = MAXCITYLEN + 1
                .CityAbbreviation = IntPtrOutCityAbbreviation
                .CityAbbreviationSize = MAXABCITYLEN + 1
                .AnswerCountyName = IntPtrOutCountyName
                .CountyName = IntPtrRawCountyName
                ' Both county sizes follow the same option. The raw county pointer is set on every
                ' call, so with the option off the engine gets an allocated buffer with size 0.
                If _OptionReturnCounty Then
                    .AnswerCountyNameSize = MAXCITYLEN + 1
                    .CountyNameSize = MAXCITYLEN + 1
                Else
                    .AnswerCountyNameSize = 0
                    .CountyNameSize = 0
                End If
                .AnswerCountry = IntPtrOutCountry
                .AnswerCountrySize = MAXADDRLEN + 1
                .AnswerFirm = IntPtrOutFirm
                .AnswerFirmSize = MAXADDRLEN + 1
                .State = IntPtrOutState
                .StateSize = MAXSTLEN + 1
                .AnswerUrbanization = IntPtrOutUrbanization
                .AnswerUrbanizationSize = MAXCITYLEN + 1
                .ZIPCode = IntPtrOutZIPCode
                .ZIPCodeSize = MAXZIPLEN + 1

                ' Raw buffers use the same widths as their Answer counterparts.
                .Firm = IntPtrRawFirm
                .FirmSize = MAXADDRLEN + 1
                .AddressLine1 = IntPtrRawAddressLine1
                .AddressLine1Size = MAXADDRLEN + 1
                .AddressLine2 = IntPtrRawAddressLine2
                .AddressLine2Size = MAXADDRLEN + 1
                .AddressLine3 = IntPtrRawAddressLine3
                .AddressLine3Size = MAXADDRLEN + 1
                .Urbanization = IntPtrRawUrbanization
                .UrbanizationSize = MAXCITYLEN + 1
                .City = IntPtrRawCity
                .CitySize = MAXCITYLEN + 1
                .Country = IntPtrRawCountry
                .CountrySize = MAXADDRLEN + 1

                .NcoaLinkQueryBusinessName = IntPtrNcoaLinkQueryBusinessName
                ' Every name buffer gets 51 bytes, whichever NCOALink options are set.
                .NcoaLinkQueryBusinessNameSize = MAXADDRLEN + 1
                .NcoaLinkQueryPrefixName = IntPtrNcoaLinkQueryPrefixName
                .NcoaLinkQueryPrefixNameSize = MAXADDRLEN + 1
                .NcoaLinkQueryFirstName = IntPtrNcoaLinkQueryFirstName
                .NcoaLinkQueryFirstNameSize = MAXADDRLEN + 1
                .NcoaLinkQueryMiddleName = IntPtrNcoaLinkQueryMiddleName
                .NcoaLinkQueryMiddleNameSize = MAXADDRLEN + 1
                .NcoaLinkQueryLastName = IntPtrNcoaLinkQueryLastName
                .NcoaLinkQueryLastNameSize = MAXADDRLEN + 1
                .NcoaLinkQuerySuffixName = IntPtrNcoaLinkQuerySuffixName
                .NcoaLinkQuerySuffixNameSize = MAXADDRLEN + 1
            End With

            ' StructureToPtr writes Marshal.SizeOf(TEncodingInformation) bytes into this block, the
            ' value EncodingInformationSize reports, and the engine reads the same layout back from
            ' it, so the block is never smaller than that.
            EncodingInformationPointer = Marshal.AllocHGlobal(Math.Max(ENCODESIZE, Marshal.SizeOf(_EncodingInformation)))

            ' Marshals the whole record, with byte arrays inline and pointers as addresses, into
            ' the block the engine reads and writes.
            Marshal.StructureToPtr(_EncodingInformation, EncodingInformationPointer, True)

            ' The status is stored first, so StatusCode is set whether or not the mapping below
            ' throws.
            _StatusCode = EncodeAddressStdCall(EncodingInformationPointer)

            ' A True result throws with the mapped label, and every output field keeps the value
            ' it had before this call.
            If SetStatusAndRaiseException() Then
                Throw New ZIPFOURceException(_StatusMessage)
            Else
                ' Reads back the record the engine wrote, replacing the persistent field; its
                ' pointer fields still name the blocks freed in the Finally.
                _EncodingInformation = CType(Marshal.PtrToStructure(EncodingInformationPointer,
                                                                           GetType(TEncodingInformation)), TEncodingInformation)
                ' PtrToStringAnsi with a length reads exactly that many bytes, past any
                ' terminator. Each field comes back at full width, such as 51 characters for an
                ' address line, and the getters strip the padding.
                _OutAddressLine1 = Marshal.PtrToStringAnsi(IntPtrOutAddressLine1, MAXADDRLEN + 1)
                _OutAddressLine2 = Marshal.PtrToStringAnsi(IntPtrOutAddressLine2, MAXADDRLEN + 1)
                _OutAddressLine3 = Marshal.PtrToStringAnsi(IntPtrOutAddressLine3, MAXADDRLEN + 1)
                _OutCity = Marshal.PtrToStringAnsi(IntPtrOutCity, MAXCITYLEN + 1)
                _OutCityAbbreviation = Marshal.PtrToStringAnsi(IntPtrOutCityAbbreviation, MAXABCITYLEN + 1)
                _OutCountry = Marshal.PtrToStringAnsi(IntPtrOutCountry, MAXADDRLEN + 1)
                ' Skipped without the option, so OutCountyName and RawCountyName keep their
                ' earlier values.
                If _OptionReturnCounty Then
                    _OutCountyName = Marshal.PtrToStringAnsi(IntPtrOutCountyName, MAXCITYLEN + 1)
                    _RawCountyName = Marshal.PtrToStringAnsi(IntPtrRawCountyName, MAXCITYLEN + 1)
                End If
                _OutFirm = Marshal.PtrToStringAnsi(IntPtrOutFirm, MAXADDRLEN + 1)
                If _OptionUseSecondaryAddress Then
                    _OutSecondaryAddressLine = Marshal.PtrToStringAnsi(IntPtrOutSecondaryAddressLine, MAXADDRLEN + 1)
                    _RawSecondaryAddressLine = Marshal.PtrToStringAnsi(IntPtrRawSecondaryAddressLine, MAXADDRLEN + 1)
                End If
                _OutState = Marshal.PtrToStringAnsi(IntPtrOutState, MAXSTLEN + 1)
                _OutUrbanization = Marshal.PtrToStringAnsi(IntPtrOutUrbanization, MAXCITYLEN + 1)
                _OutZIPCode = Marshal.PtrToStringAnsi(IntPtrOutZIPCode, MAXZIPLEN + 1)
                ' The Raw buffers are read at the sizes declared for them, so that the next call
                ' allocates each at full size again.
                _RawFirm = Marshal.PtrToStringAnsi(IntPtrRawFirm, MAXADDRLEN + 1)
                _RawAddressLine3 = Marshal.PtrToStringAnsi(IntPtrRawAddressLine3, MAXADDRLEN + 1)
                _RawAddressLine2 = Marshal.PtrToStringAnsi(IntPtrRawAddressLine2, MAXADDRLEN + 1)
                _RawAddressLine1 = Marshal.PtrToStringAnsi(IntPtrRawAddressLine1, MAXADDRLEN + 1)
                _RawUrbanization = Marshal.PtrToStringAnsi(IntPtrRawUrbanization, MAXCITYLEN + 1)
                _RawCity = Marshal.PtrToStringAnsi(IntPtrRawCity, MAXCITYLEN + 1)
                _RawCountry = Marshal.PtrToStringAnsi(IntPtrRawCountry, MAXADDRLEN + 1)
                _NcoaLinkQueryBusinessName = Marshal.PtrToStringAnsi(IntPtrNcoaLinkQueryBusinessName, MAXADDRLEN + 1)
                _NcoaLinkQueryPrefixName = Marshal.PtrToStringAnsi(IntPtrNcoaLinkQueryPrefixName, MAXADDRLEN + 1)
                _NcoaLinkQueryFirstName = Marshal.PtrToStringAnsi(IntPtrNcoaLinkQueryFirstName, MAXADDRLEN + 1)
                _NcoaLinkQueryMiddleName = Marshal.PtrToStringAnsi(IntPtrNcoaLinkQueryMiddleName, MAXADDRLEN + 1)
                _NcoaLinkQueryLastName = Marshal.PtrToStringAnsi(IntPtrNcoaLinkQueryLastName, MAXADDRLEN + 1)
                _NcoaLinkQuerySuffixName = Marshal.PtrToStringAnsi(IntPtrNcoaLinkQuerySuffixName, MAXADDRLEN + 1)

                With _EncodingInformation
                    ' ASCII decoding turns each byte into one character, so a three-byte area code
                    ' always gives a three-character string.
                    _AreaCode = System.Text.Encoding.ASCII.GetString(.AreaCode)
                    _CarrierRoute = System.Text.Encoding.ASCII.GetString(.CarrierRoute)
                    ' Chr turns each single-byte code into a one-character string.
                    _CheckDigit = Chr(.CheckDigit)
                    _CongressionalDistrict = System.Text.Encoding.ASCII.GetString(.CongressionalDistrict)
                    _DayLightSavingsIndicator = .DayLightSavings
                    _DeliveryPoint = System.Text.Encoding.ASCII.GetString(.DeliveryPoint)
                    _DPV = Chr(.DPV)
                    _DPVCMRA = Chr(.DPVCMRA)
                    _DPVDisabled = .DPVDisabled
                    _DPVFootnotes = System.Text.Encoding.ASCII.GetString(.DPVFootnotes)
                    _DPVFP = Chr(.DPVFP)
                    _DPVNoStat = Chr(.DPVNoStat)
                    _DPVVacant = Chr(.DPVVacant)
                    _EnhancedLineOfTravel = System.Text.Encoding.ASCII.GetString(.EnhancedLineOfTravel)
                    _IMCharacterString = System.Text.Encoding.ASCII.GetString(.IMCharacterString)
                    _IMDataPayLoad = System.Text.Encoding.ASCII.GetString(.IMDataPayLoad)
                    _FinanceNumber = System.Text.Encoding.ASCII.GetString(.FinanceNumber)
                    _FIPSCountyCode = System.Text.Encoding.ASCII.GetString(.FIPSCountyCode)
                    _Footnotes = System.Text.Encoding.ASCII.GetString(.Footnotes)
                    _GeoCoded = .GeoCoded
                    _LACSIndicator = Chr(.LACSIndicator)

                    ' The record's LACSFootnote bytes feed LACSLinkFootnote.
                    _LACSLinkFootnote = System.Text.Encoding.ASCII.GetString(.LACSFootnote)
                    _LACSLinkIndicator = Chr(.LACSLinkIndicator)
                    _LACSLinkDisabled = .LACSLinkDisabled
                    _Latitude = .Latitude
                    _Longitude = .Longitude

                    _NcoaLinkFootnote = System.Text.Encoding.ASCII.GetString(.NcoaLinkFootnote)
                    _AnkLinkFootnote = System.Text.Encoding.ASCII.GetString(.AnkLinkFootnote)
                    _MoveType = Chr(.MoveType)

                    _AcsAddressType = Chr(.AcsAddressType)

                    _ZIP5ValidFlag = Chr(.ZIP5ValidFlag)
                    _POBOXOnlyFlag = Chr(.POBOXOnlyFlag)
                    _DPVPBSAIndicator = Chr(.DPVPBSAIndicator)
                    _DPVNSLIndicator = Chr(.DPVNSLIndicator)
                    _DPVDNAIndicator = Chr(.DPVDNAIndicator)
                    _DPVPOBoxThrowback = Chr(.DPVPOBoxThrowback)
                    _DPVNDDIndicator = Chr(.DPVNDDIndicator)
                    _DPVNDDMonIndicator = Chr(.DPVNDDMonIndicator)
                    _DPVNDDTueIndicator = Chr(.DPVNDDTueIndicator)
                    _DPVNDDWedIndicator = Chr(.DPVNDDWedIndicator)
                    _DPVNDDThuIndicator = Chr(.DPVNDDThuIndicator)
                    _DPVNDDFriIndicator = Chr(.DPVNDDFriIndicator)
                    _DPVNDDSatIndicator = Chr(.DPVNDDSatIndicator)
                    _DPVNDDSunIndicator = Chr(.DPVNDDSunIndicator)

                    ' Trim only removes whitespace. When the two bytes are blank, _DPVNSRC keeps
                    ' the value it already had, none after Clear. Two digits such as "03" convert
                    ' through their number to Collision.
                    If System.Text.Encoding.ASCII.GetString(.DPVNSRC).Trim() <> "" Then
                        _DPVNSRC = CType(System.Text.Encoding.ASCII.GetString(.DPVNSRC), EDpvNsrc)
                    End If
                    _DPVEnhancedCode = Chr(.DPVEnhancedCode)
                    _DPVDrop = Chr(.DPVDrop)
                    _OriginalDP = System.Text.Encoding.ASCII.GetString(.OriginalDP)
                    ' TryParse uses the current culture. A blank or unreadable date leaves
                    ' MinValue, the same value Clear sets.
                    If Not DateTime.TryParse(System.Text.Encoding.ASCII.GetString(.MoveEffectiveDate).Replace(ASCIINUL, ""), _MoveEffectiveDate) Then

                        _MoveEffectiveDate = DateTime.MinValue
                    End If

                    _OutCountryCode = System.Text.Encoding.ASCII.GetString(.CountryCode)

                End With

                ' Without the option, the parsed parts keep Clear's empty strings or the values
                ' from an earlier call.
                If _OptionReturnParsedAddressInformation Then
                    With _EncodingInformation
                        _ParsedPMBDesignator = System.Text.Encoding.ASCII.GetString(.PMBDesignator)
                        _ParsedPMBNumber = System.Text.Encoding.ASCII.GetString(.PMBNumber)
                        _ParsedPostDirectional = System.Text.Encoding.ASCII.GetString(.Postdirectional)
                        _ParsedPreDirectional = System.Text.Encoding.ASCII.GetString(.Predirectional)
                        ' Stops at the first zero byte, so the digits "123" followed by zeros give
                        ' "123". The other parts keep their full array length until their getters
                        ' trim.
                        _ParsedPrimaryNumber = GetStringFromByteArray(.PrimaryNumber)
                        _ParsedStreetName = System.Text.Encoding.ASCII.GetString(.AnswerStreetName)
                        _ParsedSuffix = System.Text.Encoding.ASCII.GetString(.AnswerSuffix)
                        _ParsedUnitDesignator = System.Text.Encoding.ASCII.GetString(.AnswerUnitDesignator)
                        _ParsedUnitNumber = System.Text.Encoding.ASCII.GetString(.UnitNumber)

                        _RawParsedStreetName = System.Text.Encoding.ASCII.GetString(.StreetName)
                        _RawParsedSuffix = System.Text.Encoding.ASCII.GetString(.Suffix)
                        _RawParsedUnitDesignator = System.Text.Encoding.ASCII.GetString(.UnitDesignator)

                    End With
                End If
                _RDI = Chr(_EncodingInformation.RDI)
                _RecordType = Chr(_EncodingInformation.RecordType)
                ' The two ASCII digits convert through their number, so "31" becomes
                ' SingleResponseExactMatch.
                _ReturnCode = CType(System.Text.Encoding.ASCII.GetString(_EncodingInformation.ReturnCode), EReturnCode)
                _SuiteLinkFootnote = System.Text.Encoding.ASCII.GetString(_EncodingInformation.SuiteLinkFootnote)
                _TimeZone = System.Text.Encoding.ASCII.GetString(_EncodingInformation.TimeZone)
            End If

        Finally

            ' The record block is freed first; nothing reads the pointers stored in the record
            ' after the read-back above.
            Marshal.FreeHGlobal(EncodingInformationPointer)

            Marshal.FreeHGlobal(IntPtrInAddressLine1)
            Marshal.FreeHGlobal(IntPtrInAddressLine2)
            Marshal.FreeHGlobal(IntPtrInAddressLine3)
            Marshal.FreeHGlobal(IntPtrInCity)
            Marshal.FreeHGlobal(IntPtrInCountry)
            Marshal.FreeHGlobal(IntPtrInFirm)
            Marshal.FreeHGlobal(IntPtrInName)
            ' These two blocks are allocated only when the option is set, and FreeHGlobal ignores
            ' a zero pointer.
            If _OptionUseSecondaryAddress Then
                Marshal.FreeHGlobal(IntPtrInSecondaryAddressLine)
                Marshal.FreeHGlobal(IntPtrOutSecondaryAddressLine)
            End If
            Marshal.FreeHGlobal(IntPtrInState)
            Marshal.FreeHGlobal(IntPtrInUrbanization)
            Marshal.FreeHGlobal(IntPtrInZIPCode)

            Marshal.FreeHGlobal(IntPtrListName)
            ' The options block exists only when _OptionsSet was True at allocation.
            If _OptionsSet Then
                Marshal.FreeHGlobal(IntPtrEncodingOptions)
            End If
            Marshal.FreeHGlobal(IntPtrOutAddressLine1)
            Marshal.FreeHGlobal(IntPtrOutAddressLine2)
            Marshal.FreeHGlobal(IntPtrOutAddressLine3)
            Marshal.FreeHGlobal(IntPtrOutCity)
            Marshal.FreeHGlobal(IntPtrOutCityAbbreviation)
            If _OptionReturnCounty Then
                Marshal.FreeHGlobal(IntPtrOutCountyName)
            End If
            Marshal.FreeHGlobal(IntPtrOutCountry)
            Marshal.FreeHGlobal(IntPtrOutFirm)
            Marshal.FreeHGlobal(IntPtrOutState)
            Marshal.FreeHGlobal(IntPtrOutUrbanization)
            Marshal.FreeHGlobal(IntPtrOutZIPCode)

            Marshal.FreeHGlobal(IntPtrRawFirm)
            ' The raw secondary and raw county buffers are freed unconditionally because every
            ' call allocates them.
            Marshal.FreeHGlobal(IntPtrRawSecondaryAddressLine)
            Marshal.FreeHGlobal(IntPtrRawAddressLine3)
            Marshal.FreeHGlobal(IntPtrRawAddressLine2)
            Marshal.FreeHGlobal(IntPtrRawAddressLine1)
            Marshal.FreeHGlobal(IntPtrRawUrbanization)
            Marshal.FreeHGlobal(IntPtrRawCity)
            Marshal.FreeHGlobal(IntPtrRawCountyName)
            Marshal.FreeHGlobal(IntPtrRawCountry)

            Marshal.FreeHGlobal(IntPtrNcoaLinkQueryBusinessName)
            Marshal.FreeHGlobal(IntPtrNcoaLinkQueryPrefixName)
            Marshal.FreeHGlobal(IntPtrNcoaLinkQueryFirstName)
            Marshal.FreeHGlobal(IntPtrNcoaLinkQueryMiddleName)
            Marshal.FreeHGlobal(IntPtrNcoaLinkQueryLastName)
            Marshal.FreeHGlobal(IntPtrNcoaLinkQuerySuffixName)

        End Try

    End Sub

#End Region 'Constructor and Method


#Region "Shared Methods"
    ''' <summary>
    ''' The SetZIPFOURceOptions sets specific options for the ZIP FOURce encoder. Once an option has been set, it will persist throughout the current encoding session until the option setting is changed or the CloseZIPFOURce call is made.
    ''' </summary>
    ''' <param name="EncodingOptionsPointer">
    ''' EncodingOptionsPointer is a TEncodingOptions structure containing the options to apply to the current ZIP FOURce encoder. The TEncodingOptions structure is used to set the encoder options. For more information on this structure, refer to the ZIPFOURce DLL API Specification.
    ''' </param>
    Public Shared Sub SetZIPFOURceOptions(ByRef EncodingOptionsPointer As TEncodingOptions)
        ' Sends options through the separate SetZIPFOURceOptionsStdCall entry point. Any nonzero
        ' result throws a fixed message and does not go through SetStatusAndRaiseException.
        Dim intReturnCode As Integer
        intReturnCode = SetZIPFOURceOptionsStdCall(EncodingOptionsPointer)
        If intReturnCode <> 0 Then
            Throw New ZIPFOURceException("Error setting options")
        End If
    End Sub

#End Region 'Shared Methods

#Region "Private methods"
    ''' <summary>
    ''' Checks the field _ZF rather than the ZF argument, so _ZF must already be set, and a Nothing
    ''' _ZF raises NullReferenceException. It either throws or returns True.
    ''' </summary>
    Private Function CheckOpenStatus(ByRef ZF As ZIPFOURce) As Boolean
        If Not _ZF.Active Then
            Throw New ZIPFOURceException("ZIPFOURce files are not open and active")
        End If
        Return True
    End Function

    ''' <summary>
    ''' Maps _StatusCode to _StatusMessage and returns True when Encode should throw. Codes 0, 27
    ''' and 30 to 38 set a message and reach the final Return False, as do 110 to 198. Codes 1 to
    ''' 26, 28, 29, 39 and 199 return True.
    ''' </summary>
    Private Function SetStatusAndRaiseException() As Boolean
        Select Case _StatusCode
            Case 0
                _StatusMessage = "Successful"
            Case 1
                _StatusMessage = "ZIP FOURce DLL Has Expired"
                Return True
            Case 2
                _StatusMessage = "Exception Using TEncoderInformation"
                Return True
            Case 3
                _StatusMessage = "Exception Opening ZIPFOURce"
                Return True
            Case 4
                _StatusMessage = "Exception Activating ZIPFOURce"
                Return True
            Case 5
                _StatusMessage = "ZIPFOURce is not Active"
                Return True
            Case 6
                _StatusMessage = "Exception Returning TEncodeStatus - ZIPFOURce Open and Active"
                Return True
            Case 7
                _StatusMessage = "Exception in CloseZIPFOURce"
                Return True
            Case 8
                _StatusMessage = "TEncodingOptions is NULL"
                Return True
            Case 9
                _StatusMessage = "Access Violation : Set ZIPFOURce Options"
                Return True
            Case 10
                _StatusMessage = "TEncodingInformation is NULL"
                Return True
            Case 11
                _StatusMessage = "Exception Encoding Address"
                Return True
            Case 12
                _StatusMessage = "Encode Address Failed"
                Return True
            Case 13
                _StatusMessage = "Exception Initializing/Loading Optional ZIPFOURce Features"
                Return True
            Case 14
                _StatusMessage = "Trial Version Has Expired"
                Return True
            Case 15
                _StatusMessage = "ZIP FOURce ZIP+4 Encoder is Not Active"
                Return True

            Case 16
                _StatusMessage = "Exception in ZIP FOURce Web EncodeAddress Method"
                Return True
            Case 17
                _StatusMessage = "Input parameters are not assigned"
                Return True
            Case 18
                _StatusMessage = "Buffer insufficient for result"
                Return True
            Case 19
                _StatusMessage = "General Exception"
                Return True
            Case 20
                _StatusMessage = "General function failure"
                Return True
            Case 21
                _StatusMessage = "Function call successful - buffer insufficient for result"
                Return True
            Case 22
                _StatusMessage = "General function failure - buffer insufficient for result"
                Return True
            Case 23
                _StatusMessage = "Specified list name is not active"
                Return True
            Case 24
                _StatusMessage = "Internal counts are not defined"
                Return True
            Case 25
                _StatusMessage = "Internal counts integer overflow"
                Return True
            Case 26
                _StatusMessage = "Internal counts conversion error"
                Return True
            Case 27
                _StatusMessage = "ZIPFOURce DPV/LACSLink lookup is not disabled"
            Case 28
                _StatusMessage = "Exception populating address record list"
                Return True
            Case 29
                _StatusMessage = "NCOALink processing time out interval exceeded"
                Return True
            Case 30
                _StatusMessage = "List name was not specified"
            Case 31
                _StatusMessage = "Specifed list name already active"
            Case 32
                _StatusMessage = "specified list name was not started"
            Case 33
                _StatusMessage = "PAF database ID not on file"
            Case 34
                _StatusMessage = "PAF ID did not match PAF on file"
            Case 35
                _StatusMessage = "PAF Broker/Agent ID did not match PAF on file"
            Case 36
                _StatusMessage = "PAF Administrator ID did not match PAF of file"
            Case 37
                _StatusMessage = "Internal NCOALink counts are not defined"
            Case 38
                _StatusMessage = "Error updating NCOALink CSL"
            Case 39
                _StatusMessage = "NCOALink lookup must be performed using a list"
                Return True
            ' Labels from 110 to 199 line up with EReturnCode members 100 lower, such as 131
            ' Single with SingleResponseExactMatch = 31. Codes 124, 126 to 128 and 136 to 138 have
            ' no such member.
            Case 110
                _StatusMessage = "Invalid Address"
                Return False
            Case 111
                _StatusMessage = "Invalid Zip"
                Return False
            Case 112
                _StatusMessage = "Invalid State"
                Return False
            Case 113
                _StatusMessage = "Invalid City"
                Return False
            Case 117
                _StatusMessage = "Insufficient Data"
                Return False
            Case 121
                _StatusMessage = "Not Found"
                Return False
            Case 122
                _StatusMessage = "Multiple Addresses"
                Return False
            Case 123
                _StatusMessage = "Error in Primary"
                Return False
            Case 124
                _StatusMessage = "Error In Secondary"
                Return False
            Case 126
                _StatusMessage = "Moved Box Closed"
                Return False
            Case 127
                _StatusMessage = "Moved No Forward"
                Return False
            Case 128
                _StatusMessage = "Moved Foreign"
                Return False
            Case 131
                _StatusMessage = "Single"
                Return False
            Case 132
                _StatusMessage = "Default"
                Return False
            Case 133
                _StatusMessage = "Not Deliverable"
                Return False
            Case 136
                _StatusMessage = "Individual Move"
                Return False
            Case 137
                _StatusMessage = "Family Move"
                Return False
            Case 138
                _StatusMessage = "Business Move"
                Return False
            Case 139
                _StatusMessage = "LACS Link Conversion"
                Return False
            Case 198
                _StatusMessage = "Non USPS"
                Return False
            ' Among the codes from 110 upward, only 199 makes Encode throw.
            Case 199
                _StatusMessage = "Error"
                Return True
            ' Any code not listed, for example 40 or 125, is reported as Unknown Error and makes
            ' Encode throw.
            Case Else
                _StatusMessage = "Unknown Error"
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Decodes bytes one at a time with Chr until the first zero byte. An array with no zero is
    ''' read to its end, and a leading zero gives an empty string.
    ''' </summary>
    Private Function GetStringFromByteArray(ByVal byteArray() As Byte) As String
        Dim sb As New System.Text.StringBuilder("")
        For Each b In byteArray
            If b = 0 Then
                Exit For
            End If
            sb.Append(Chr(b))
        Next
        Return sb.ToString
    End Function

#End Region 'Private methods

End Class
