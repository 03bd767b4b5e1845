/* Stand-in for ZIPFOURce.dll, the FENTARO ZIP+4 engine that FentaroZIPFOURce wraps, and for the
 * kernel32 calls of that wrapper (LoadLibraryEx, FreeLibrary, FormatMessageA), which Mono reaches
 * through the dllmap in FentaroZIPFOURce.dll.config. The vendor's engine is a Windows DLL; this one
 * works on its own small data file, ZIPFOURceData.txt beside it, and has only the entry points that
 * the wrapper calls. Its structures follow the wrapper's layouts in this process (Pack 1, pointers
 * at the process's size). Built into bin/libZIPFOURce.so by ZIPFOURce.targets, which puts it beside
 * every program that carries FentaroZIPFOURce.dll. */
#define _GNU_SOURCE
#include <ctype.h>
#include <dlfcn.h>
#include <errno.h>
#include <math.h>
#include <pthread.h>
#include <stdarg.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <time.h>

#pragma pack(push, 1)
typedef struct { char *text; int32_t size; } Text; /* a caller's buffer and the bytes it may take */

typedef struct { /* ZIPFOURceEncode.TEncodingOptions */
    uint8_t ReturnCase, FirmAsIs, UseCapitalizationTable, SwapAddressLines, StandardizeDeliveryAddress, StandardizeCity,
        AbbreviateCity, ExtendedMatching, UseSmallTownDefault, HyphenateZIPCode, IgnoreNonUSPS, Reserved2, Reserved3,
        Reserved4, StandardizeCountry, GeoCodeAddress, ReturnZIP5GeoCodes, RDILookup, AddCountryInformation,
        AreaCodeTimeZoneLookup, ReturnZIP5CheckDigit, LACSLinkLookup, FourStateCustomerBarcode, SuiteLinkLookup, NoDpvCmra,
        NoDpvNoStat, NoDpvVacant, AbbreviateAddress, Reserved4a, NCOALinkLookup;
    int32_t FentaroPafId;
    char PafId[18], BrokerAgentId[16], AdministratorId[16], ProcessingCategory, MatchingLogic;
    int32_t NumberOfMonthsRequested;
    char DataReturned;
    int32_t TimeOutInterval;
    uint8_t MPEMode;
    int32_t CustomerNumber;
    char Reserved5[7];
} TEncodingOptions;

typedef struct { /* ZIPFOURce.TEncoderStatus */
    uint8_t Active; Text ActiveMessage; char ZIP4Date[10]; int32_t DaysRemaining; uint8_t AMSAPILoaded; char AMSAPIVersion[15];
    uint8_t ZIP4Open; Text ZIP4OpenMessage; uint8_t ZIP4Installed; Text ZIP4InstalledMessage;
    uint8_t CountyNamesAvailable; Text CountyNamesMessage;
    uint8_t ELOTOpen; Text ELOTOpenMessage; uint8_t ELOTInstalled; Text ELOTInstalledMessage; char ELOTFileVersions[15], ELOTDate[10];
    uint8_t EWSInstalled, EWSOpen; char EWSDate[10];
    uint8_t DPVInstalled, DPVOpen; char DPVDate[10];
    uint8_t LatLonOpen; Text LatLonOpenMessage; uint8_t LatLonInstalled; Text LatLonInstalledMessage; char LatLonFileVersions[15], LatLonDate[10];
    uint8_t CountryLookupAvailable; Text CountryLookupMessage; char CountryLookupFileVersions[15], CountryLookupDate[10];
    char ZIPFOURceVersion[15];
    uint8_t RDIOpen, RDIInstalled; Text RDIMessage; char RDIDate[10];
    int32_t DaysRemainingAPI;
    uint8_t CountryLookUpInstalled, AreaCodeLookUpInstalled, AreaCodeLookUpAvailable; Text AreaCodeLookupMessage;
    char AreaCodeLookupFileVersions[15], AreaCodeLookUpDate[10];
    uint8_t DPVAPILoaded; Text DPVInstalledMessage, DPVOpenMessage; uint8_t DPVDisabled; int32_t DPVDaysRemaining; char DPVAPIVersion[15];
    uint8_t LACSLinkInstalled; Text LACSLinkInstalledMessage; uint8_t LACSLinkOpen; Text LACSLinkOpenMessage; uint8_t LACSLinkDisabled;
    char LACSLinkDate[10]; int32_t LACSLinkReleaseNumber, LACSLinkDaysRemaining; char LACSLinkDataType[15];
    uint8_t SuiteLinkInstalled; Text SuiteLinkInstalledMessage; uint8_t SuiteLinkOpen; Text SuiteLinkOpenMessage;
    char SuiteLinkDate[10]; int32_t SuiteLinkReleaseNumber, SuiteLinkDaysRemaining; char SuiteLinkDataType[15];
    uint8_t NcoaLinkInstalled; Text NcoaLinkInstalledMessage; uint8_t NcoaLinkOpen; Text NcoaLinkOpenMessage;
    char NcoaLinkDate[10]; int32_t NcoaLinkReleaseNumber, NcoaLinkDaysRemaining; char NcoaLinkDataType[15];
    char Reserved12[176];
} TEncoderStatus;

typedef struct { /* ZIPFOURceEncode.TEncodingInformation */
    TEncodingOptions *EncodingOptions; char *ListName;
    char IMBBarcodeIdentifier[2], IMServiceTypeIdentifier[3], IMCustomerIdentifier[6], IMSequenceNumber[9], Reserved0[76];
    char *InFirm, *InName, *InSecondaryAddressLine, *InAddressLine3, *InAddressLine2, *InAddressLine1, *InUrbanization, *InCity,
        *InState, *Reserved2, *InZIPCode, *InCountry;
    char InEmdp1[19], InEmdp2[19], Reserved3[358];
    Text Firm, Reserved4, SecondaryAddressLine, AddressLine3, AddressLine2, AddressLine1, Urbanization, City, CityAbbreviation, State, ZIPCode;
    char PrimaryNumber[10], Predirectional[2], StreetName[28], Suffix[4], Postdirectional[2], UnitDesignator[4], UnitNumber[8],
        PMBDesignator[3], PMBNumber[8], AnswerStreetName[28], AnswerSuffix[4], AnswerUnitDesignator[4], Reserved6[31];
    Text AnswerFirm, Reserved7, AnswerSecondaryAddressLine, AnswerAddressLine3, AnswerAddressLine2, AnswerAddressLine1,
        AnswerUrbanization, AnswerCity, AnswerCountyName;
    char Reserved9[192];
    char DeliveryPoint[2], CheckDigit, CarrierRoute[4], EnhancedLineOfTravel[5], RecordType, FIPSCountyCode[3];
    Text CountyName;
    char LACSIndicator, CongressionalDistrict[2], ReturnCode[2], Footnotes[100], DPV, DPVCMRA, DPVFP, DPVNoStat, DPVVacant,
        Reserved9B[6], DPVFootnotes[10], RDI;
    uint8_t DPVDisabled; char LACSFootnote[2], LACSLinkIndicator; uint8_t LACSLinkDisabled; char SuiteLinkFootnote[2], FinanceNumber[6];
    int32_t AddressRecords; void *AddressRecordList; int32_t AddressRecordListCount; char Reserved10[337];
    Text Country, AnswerCountry; char CountryCode[2]; uint8_t GeoCoded; double Latitude, Longitude;
    char AreaCode[3], TimeZone[10]; uint8_t DayLightSavings; char IMDataPayLoad[31], IMCharacterString[65];
    Text NcoaLinkQueryBusinessName; char NcoaLinkFootnote[2], AnkLinkFootnote[2], MoveType, MoveEffectiveDate[10], AcsAddressType;
    Text NcoaLinkQueryPrefixName, NcoaLinkQueryFirstName, NcoaLinkQueryMiddleName, NcoaLinkQueryLastName, NcoaLinkQuerySuffixName;
    char Reserved11[13], ZIP5ValidFlag, POBOXOnlyFlag, DPVPBSAIndicator, DPVNSLIndicator, DPVDNAIndicator, DPVPOBoxThrowback,
        DPVNDDIndicator, DPVNDDDays[7], DPVNSRC[2], DPVEnhancedCode, DPVDrop, OriginalDP[2], Reserved14[191];
} TEncodingInformation;
#pragma pack(pop)

/* The wrapper's marshalled sizes: 107, 652 and 1982 bytes with 4-byte pointers, more with wider ones. */
_Static_assert(sizeof(TEncodingOptions) == 107, "TEncodingOptions");
_Static_assert(sizeof(TEncoderStatus) == 652 + 19 * (sizeof(char *) - 4), "TEncoderStatus");
_Static_assert(sizeof(TEncodingInformation) == 1982 + 44 * (sizeof(char *) - 4), "TEncodingInformation");

/* The data file's records (see ZIPFOURceData.txt). */
typedef struct { char zip[6], city[29], abbreviation[14], state[3], fips[6], county[29]; } Place;
typedef struct {
    char zip[6], predirectional[3], street[29], suffix[5], postdirectional[3], parity, plus4[5], route[5], type;
    long low, high;
    double latitude[2], longitude[2];
} Range;
typedef struct { char zip[6], street[29], units[64], cmra, rdi; long number; } Point;

static struct {
    int loaded;
    char version[15], released[11];
    long expires[3]; /* ZIP+4 data, DPV data, engine: days since 1970 */
    Place *places; Range *ranges; Point *points;
    int place_count, range_count, point_count;
} data;

static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;
static int open_count; /* Opens not yet closed: every adapter opens its own */
static TEncodingOptions session_options; /* SetZIPFOURceOptionsStdCall's, for encodes that attach none */
static __thread char last_error[256];

static int fail(int code, const char *format, ...)
{
    va_list arguments;
    va_start(arguments, format);
    vsnprintf(last_error, sizeof last_error, format, arguments);
    va_end(arguments);
    return code;
}

static long day_of(int year, int month, int day)
{
    struct tm date = { .tm_year = year - 1900, .tm_mon = month - 1, .tm_mday = day };
    return (long)(timegm(&date) / 86400);
}

static long today(void)
{
    time_t now = time(0);
    struct tm local;
    localtime_r(&now, &local);
    return day_of(local.tm_year + 1900, local.tm_mon + 1, local.tm_mday);
}

/* The path of a file beside this library. */
static void beside(char *path, size_t size, const char *name)
{
    Dl_info self;
    const char *folder = dladdr((void *)beside, &self) ? self.dli_fname : "";
    const char *slash = strrchr(folder, '/');
    snprintf(path, size, "%.*s%s", slash ? (int)(slash - folder + 1) : 0, folder, name);
}

#define COPY(to, from) snprintf(to, sizeof to, "%s", from)

/* A new record at the end of a list, which grows sixteen records at a time. */
static void *grow(void *items, int count, size_t size)
{
    return count % 16 ? items : realloc(items, (count + 16) * size);
}

#define ADD(items, count) (items = grow(items, count, sizeof *items), &items[count++])

static int load(void)
{
    char path[4096], line[512], *field[16];
    int year, month, day;
    FILE *file;
    if (data.loaded)
        return 1;
    beside(path, sizeof path, "ZIPFOURceData.txt");
    if (!(file = fopen(path, "r")))
        return 0;
    while (fgets(line, sizeof line, file)) {
        char *rest = line;
        int n = 0;
        line[strcspn(line, "\r\n")] = 0;
        while (n < 16 && (field[n] = strsep(&rest, "|")))
            n++;
        if (n == 2 && !strcmp(field[0], "version"))
            COPY(data.version, field[1]);
        else if (n == 5 && !strcmp(field[0], "dates")) {
            COPY(data.released, field[1]);
            for (int i = 0; i < 3; i++)
                data.expires[i] = sscanf(field[i + 2], "%d/%d/%d", &year, &month, &day) == 3 ? day_of(year, month, day) : 0;
        } else if (n == 7 && !strcmp(field[0], "place")) {
            Place *p = ADD(data.places, data.place_count);
            COPY(p->zip, field[1]); COPY(p->city, field[2]); COPY(p->abbreviation, field[3]);
            COPY(p->state, field[4]); COPY(p->fips, field[5]); COPY(p->county, field[6]);
        } else if (n == 16 && !strcmp(field[0], "range")) {
            Range *r = ADD(data.ranges, data.range_count);
            COPY(r->zip, field[1]); COPY(r->predirectional, field[2]); COPY(r->street, field[3]);
            COPY(r->suffix, field[4]); COPY(r->postdirectional, field[5]);
            r->low = atol(field[6]); r->high = atol(field[7]); r->parity = field[8][0];
            COPY(r->plus4, field[9]); COPY(r->route, field[10]); r->type = field[11][0];
            for (int i = 0; i < 2; i++) {
                r->latitude[i] = atof(field[12 + 2 * i]);
                r->longitude[i] = atof(field[13 + 2 * i]);
            }
        } else if (n == 7 && !strcmp(field[0], "point")) {
            Point *p = ADD(data.points, data.point_count);
            COPY(p->zip, field[1]); COPY(p->street, field[2]); p->number = atol(field[3]);
            COPY(p->units, field[4]); p->cmra = field[5][0]; p->rdi = field[6][0];
        }
    }
    fclose(file);
    return data.loaded = 1; /* without its dates, the data counts as expired */
}

/* ---- Open, status and close ---- */

static void message(Text to, const char *text)
{
    if (to.text && to.size > 0)
        snprintf(to.text, to.size, "%s", text);
}

/* Text in a fixed field, padded with the filler (no terminator). */
static void fixed(char *to, size_t size, const char *text, char filler)
{
    size_t length = strlen(text);
    memset(to, filler, size);
    memcpy(to, text, length < size ? length : size);
}

#define FIXED(to, text) fixed(to, sizeof to, text, ' ')
#define PADDED(to, text) fixed(to, sizeof to, text, 0)

static void status(TEncoderStatus *s)
{
    long now = today();
    s->Active = s->AMSAPILoaded = s->ZIP4Open = s->ZIP4Installed = s->CountyNamesAvailable = 1;
    s->DPVInstalled = s->DPVOpen = s->DPVAPILoaded = s->LatLonOpen = s->LatLonInstalled = s->RDIOpen = s->RDIInstalled = 1;
    message(s->ActiveMessage, "ZIP FOURce is active");
    message(s->ZIP4OpenMessage, "ZIP+4 files are open");
    message(s->ZIP4InstalledMessage, "ZIP+4 files are installed");
    message(s->CountyNamesMessage, "County names are available");
    message(s->DPVInstalledMessage, "DPV files are installed");
    message(s->DPVOpenMessage, "DPV files are open");
    message(s->LatLonOpenMessage, "Latitude/longitude files are open");
    message(s->LatLonInstalledMessage, "Latitude/longitude files are installed");
    message(s->RDIMessage, "RDI files are open");
    PADDED(s->ZIP4Date, data.released); PADDED(s->DPVDate, data.released);
    PADDED(s->LatLonDate, data.released); PADDED(s->RDIDate, data.released);
    PADDED(s->ZIPFOURceVersion, data.version); PADDED(s->AMSAPIVersion, data.version); PADDED(s->DPVAPIVersion, data.version);
    s->DaysRemaining = data.expires[0] - now;
    s->DPVDaysRemaining = data.expires[1] - now;
    s->DaysRemainingAPI = data.expires[2] - now;
}

int32_t OpenZIPFOURceStdCall(const void *information, TEncoderStatus *s)
{
    int code = 0;
    if (!information || !s)
        return fail(2, "No encoder information or status");
    pthread_mutex_lock(&lock);
    if (!load())
        code = fail(3, "ZIPFOURceData.txt cannot be read");
    else if (today() > data.expires[0] || today() > data.expires[1] || today() > data.expires[2])
        code = fail(1, "The ZIP FOURce data has expired");
    else
        open_count++;
    pthread_mutex_unlock(&lock);
    if (code == 0)
        status(s);
    return code;
}

int32_t GetZIPFOURceStatusStdCall(TEncoderStatus *s)
{
    if (!__atomic_load_n(&open_count, __ATOMIC_SEQ_CST))
        return fail(5, "ZIP FOURce is not open");
    status(s);
    return 0;
}

int32_t CloseZIPFOURceStdCall(void)
{
    int code = 0;
    pthread_mutex_lock(&lock);
    if (open_count)
        open_count--;
    else
        code = fail(5, "ZIP FOURce is not open");
    pthread_mutex_unlock(&lock);
    return code;
}

int32_t SetZIPFOURceOptionsStdCall(const TEncodingOptions *options)
{
    if (!options)
        return fail(8, "No encoding options");
    pthread_mutex_lock(&lock);
    session_options = *options;
    pthread_mutex_unlock(&lock);
    return 0;
}

/* ---- Encoding ---- */

/* Pairs of a standard abbreviation and a word it stands for. */
static const char *const DIRECTIONALS[] = { "N", "NORTH", "S", "SOUTH", "E", "EAST", "W", "WEST", "NE", "NORTHEAST",
    "NW", "NORTHWEST", "SE", "SOUTHEAST", "SW", "SOUTHWEST", 0 };
static const char *const SUFFIXES[] = { "ST", "STREET", "AVE", "AVENUE", "DR", "DRIVE", "BLVD", "BOULEVARD", "RD", "ROAD",
    "LN", "LANE", "PL", "PLACE", "CT", "COURT", "WAY", "WAY", "PKWY", "PARKWAY", "CIR", "CIRCLE", "HWY", "HIGHWAY", 0 };
static const char *const UNITS[] = { "APT", "APARTMENT", "STE", "SUITE", "UNIT", "UNIT", "RM", "ROOM", "FL", "FLOOR", 0 };

static const char *standard(const char *const *table, const char *word)
{
    for (; *table; table += 2)
        if (!strcmp(word, table[0]) || !strcmp(word, table[1]))
            return table[0];
    return 0;
}

/* An address line's parts, upper case and standard abbreviations. */
typedef struct { char number[11], predirectional[3], street[29], suffix[5], postdirectional[3], designator[5], unit[9]; } Line;

/* Upper case, without the spaces around it. */
static void upper(char *to, size_t size, const char *from)
{
    size_t length;
    from = from ? from + strspn(from, " ") : "";
    snprintf(to, size, "%s", from);
    for (length = strlen(to); length && to[length - 1] == ' '; )
        to[--length] = 0;
    for (; *to; to++)
        *to = toupper((unsigned char)*to);
}

/* The words in order, one space between them; empty words left out. */
static void join(char *to, size_t size, const char *const *words, int count)
{
    *to = 0;
    for (int i = 0; i < count; i++)
        if (*words[i])
            snprintf(to + strlen(to), size - strlen(to), "%s%s", *to ? " " : "", words[i]);
}

/* "number [predirectional] street [suffix] [postdirectional] [designator unit]"; 0 without a number or a street. */
static int parse(const char *text, Line *line)
{
    char words[128], *word[16], *save;
    const char *found;
    int n = 0, first = 1, last;
    memset(line, 0, sizeof *line);
    upper(words, sizeof words, text);
    for (char *c = words; *c; c++)
        if (*c == ',' || *c == '.')
            *c = ' ';
    for (char *w = strtok_r(words, " ", &save); w && n < 16; w = strtok_r(0, " ", &save))
        word[n++] = w;
    if (n < 2 || !isdigit((unsigned char)word[0][0]))
        return 0;
    COPY(line->number, word[0]);
    for (int i = 2; i < n; i++) {
        if (word[i][0] == '#' || ((found = standard(UNITS, word[i])) && i + 1 < n)) {
            COPY(line->designator, word[i][0] == '#' ? "#" : found);
            COPY(line->unit, word[i][0] == '#' && word[i][1] ? word[i] + 1 : i + 1 < n ? word[i + 1] : "");
            n = i;
            break;
        }
    }
    last = n - 1;
    if (last > first && (found = standard(DIRECTIONALS, word[first])))
        COPY(line->predirectional, found), first++;
    if (last > first && (found = standard(DIRECTIONALS, word[last])))
        COPY(line->postdirectional, found), last--;
    if (last > first && (found = standard(SUFFIXES, word[last])))
        COPY(line->suffix, found), last--;
    join(line->street, sizeof line->street, (const char *const *)word + first, last - first + 1);
    return *line->street != 0;
}

/* The text in the case that the options ask for: ECase Upper 0, Lower 1, Mixed 2, Automatic 3 (each
 * word capitalised, directionals kept upper), AsIs 4 (as the data holds it, upper). */
static void cased(char *to, size_t size, const char *text, int returnCase)
{
    snprintf(to, size, "%s", text);
    for (char *w = to; *w; w += strspn(w, " ")) {
        size_t length = strcspn(w, " ");
        char word[32];
        snprintf(word, sizeof word, "%.*s", (int)length, w);
        for (size_t i = 0; i < length; i++) {
            int big = returnCase == 2 || returnCase == 3 ? i == 0 || (length <= 2 && standard(DIRECTIONALS, word)) : returnCase != 1;
            w[i] = big ? toupper((unsigned char)w[i]) : tolower((unsigned char)w[i]);
        }
        w += length;
    }
}

static void answer(Text to, const char *text, int returnCase)
{
    if (to.text && to.size > 0)
        cased(to.text, to.size, text, returnCase);
}

static const Place *place_of(const char *zip)
{
    for (int i = 0; i < data.place_count; i++)
        if (!strcmp(data.places[i].zip, zip))
            return &data.places[i];
    return 0;
}

static int has_unit(const char *units, const char *unit)
{
    char list[sizeof ((Point *)0)->units], *save;
    COPY(list, units);
    for (char *u = strtok_r(list, " ", &save); u; u = strtok_r(0, " ", &save))
        if (!strcmp(u, unit))
            return 1;
    return 0;
}

/* Blanks the results, so that a record that does not match carries none of the last one's. */
static void clear(TEncodingInformation *e)
{
    Text *buffers[] = { &e->AnswerAddressLine1, &e->AnswerAddressLine2, &e->AnswerAddressLine3, &e->AnswerSecondaryAddressLine,
        &e->AnswerFirm, &e->AnswerUrbanization, &e->AnswerCity, &e->AnswerCountyName, &e->CityAbbreviation, &e->State,
        &e->ZIPCode, &e->CountyName };
    for (size_t i = 0; i < sizeof buffers / sizeof *buffers; i++)
        if (buffers[i]->text && buffers[i]->size > 0)
            memset(buffers[i]->text, 0, buffers[i]->size);
    memset(e->PrimaryNumber, ' ', e->Reserved6 - e->PrimaryNumber);
    memset(e->DeliveryPoint, ' ', (char *)&e->CountyName - e->DeliveryPoint);
    memset(&e->LACSIndicator, ' ', e->Reserved9B - &e->LACSIndicator);
    FIXED(e->DPVFootnotes, ""); e->RDI = ' ';
    FIXED(e->CountryCode, ""); FIXED(e->DPVNSRC, "");
    e->GeoCoded = 0;
    e->Latitude = e->Longitude = 0;
}

static int encode(TEncodingInformation *e, const TEncodingOptions *options)
{
    char text[128], zip[6] = "", city[29], state[3], line[64], zip4[11];
    const Range *range = 0;
    const Point *point = 0;
    const Place *place;
    Line in;
    int known, street = 0, dp, sum = 0, c = options->ReturnCase;
    snprintf(text, sizeof text, "%s %s", e->InAddressLine1 ? e->InAddressLine1 : "", e->InSecondaryAddressLine ? e->InSecondaryAddressLine : "");
    upper(city, sizeof city, e->InCity);
    upper(state, sizeof state, e->InState);
    if (e->InZIPCode && strspn(e->InZIPCode, "0123456789") >= 5)
        snprintf(zip, sizeof zip, "%.5s", e->InZIPCode);
    if (!parse(text, &in) || (!*zip && (!*city || !*state)))
        return 17; /* InsufficientData */

    /* The ZIP, if known, decides where to look; else the city and state. */
    known = place_of(zip) ? 2 : 0;
    for (int i = 0; i < data.place_count && !known; i++)
        known = !strcmp(data.places[i].city, city) && !strcmp(data.places[i].state, state);
    if (!known)
        return 11; /* InvalidCityStateZIPCode */
    for (int i = 0; i < data.range_count && !range; i++) {
        const Range *r = &data.ranges[i];
        const Place *p = place_of(r->zip);
        long number = atol(in.number);
        if ((known == 2 ? strcmp(r->zip, zip) : !p || strcmp(p->city, city) || strcmp(p->state, state)) || strcmp(r->street, in.street)
            || (*in.predirectional && strcmp(r->predirectional, in.predirectional)) || (*in.suffix && strcmp(r->suffix, in.suffix))
            || (*in.postdirectional && strcmp(r->postdirectional, in.postdirectional)))
            continue;
        street = 1;
        if (number >= r->low && number <= r->high && (r->parity == 'B' || (number % 2 ? 'O' : 'E') == r->parity))
            range = r;
    }
    if (!range)
        return street ? 23 : 21; /* ErrorInPrimary, AddressNotFound */

    place = place_of(range->zip);
    for (int i = 0; i < data.point_count && !point; i++)
        if (!strcmp(data.points[i].zip, range->zip) && !strcmp(data.points[i].street, range->street) && data.points[i].number == atol(in.number))
            point = &data.points[i];

    /* Standardised address, city, state and ZIP+4 */
    COPY(in.predirectional, range->predirectional);
    COPY(in.suffix, range->suffix);
    COPY(in.postdirectional, range->postdirectional);
    join(line, sizeof line, (const char *const[]){ in.number, in.predirectional, in.street, in.suffix, in.postdirectional, in.designator, in.unit }, 7);
    answer(e->AnswerAddressLine1, line, c);
    answer(e->AnswerCity, place->city, c);
    answer(e->CityAbbreviation, place->abbreviation, c);
    answer(e->State, place->state, 0);
    snprintf(zip4, sizeof zip4, "%s%s%s", range->zip, options->HyphenateZIPCode ? "-" : "", range->plus4);
    answer(e->ZIPCode, zip4, 0);
    answer(e->AnswerCountyName, place->county, c);
    answer(e->CountyName, place->county, 0);
    FIXED(e->FIPSCountyCode, place->fips + 2);
    FIXED(e->CarrierRoute, range->route);
    e->RecordType = range->type;
    FIXED(e->CountryCode, "US");

    /* Delivery point: the address number's last two digits, and the check digit that brings the digits
     * of ZIP+4 and delivery point to a multiple of ten */
    dp = atol(in.number) % 100;
    snprintf(text, sizeof text, "%s%s%02d", range->zip, range->plus4, dp);
    for (char *d = text; *d; d++)
        sum += *d - '0';
    snprintf(text, sizeof text, "%02d", dp);
    FIXED(e->DeliveryPoint, text);
    e->CheckDigit = '0' + (10 - sum % 10) % 10;

    /* DPV: Y confirmed, D secondary missing, S secondary not confirmed, N no such delivery point */
    e->DPV = !point ? 'N' : !*point->units ? (*in.unit ? 'S' : 'Y') : !*in.unit ? 'D' : has_unit(point->units, in.unit) ? 'Y' : 'S';
    e->DPVCMRA = point ? point->cmra : 'N';
    snprintf(text, sizeof text, "AA%s%s", e->DPV == 'N' ? "M3" : e->DPV == 'D' ? "N1" : e->DPV == 'S' ? "CC" : "BB", e->DPVCMRA == 'Y' ? "RR" : "");
    FIXED(e->DPVFootnotes, text);
    if (point && options->RDILookup)
        e->RDI = point->rdi;

    /* Footnotes: A ZIP corrected, B city or state corrected, N address standardised */
    upper(text, sizeof text, e->InAddressLine1);
    snprintf(zip4, sizeof zip4, "%s%s%s", strcmp(zip, range->zip) ? "A" : "", (*city && strcmp(city, place->city)) || (*state && strcmp(state, place->state)) ? "B" : "",
        strcmp(text, line) ? "N" : "");
    FIXED(e->Footnotes, zip4);

    /* Parsed parts: as given (standardised) and as answered */
    FIXED(e->PrimaryNumber, in.number);
    FIXED(e->Predirectional, in.predirectional);
    FIXED(e->Postdirectional, in.postdirectional);
    FIXED(e->StreetName, in.street);
    FIXED(e->Suffix, in.suffix);
    FIXED(e->UnitDesignator, in.designator);
    FIXED(e->UnitNumber, in.unit);
    cased(text, sizeof text, in.street, c); FIXED(e->AnswerStreetName, text);
    cased(text, sizeof text, in.suffix, c); FIXED(e->AnswerSuffix, text);
    cased(text, sizeof text, in.designator, c); FIXED(e->AnswerUnitDesignator, text);

    /* Latitude and longitude, interpolated along the range, to six places */
    if (options->GeoCodeAddress) {
        double at = range->high > range->low ? (double)(atol(in.number) - range->low) / (range->high - range->low) : 0.5;
        e->Latitude = round((range->latitude[0] + at * (range->latitude[1] - range->latitude[0])) * 1e6) / 1e6;
        e->Longitude = round((range->longitude[0] + at * (range->longitude[1] - range->longitude[0])) * 1e6) / 1e6;
        e->GeoCoded = 1;
    }
    return 31; /* SingleResponseExactMatch */
}

/* The status is 100 and the two-digit return code (131 Single, 121 Not Found, ...). */
int32_t EncodeAddressStdCall(TEncodingInformation *e)
{
    TEncodingOptions options;
    char code[3];
    if (!e)
        return fail(10, "No encoding information");
    if (!__atomic_load_n(&open_count, __ATOMIC_SEQ_CST))
        return fail(5, "ZIP FOURce is not open");
    pthread_mutex_lock(&lock);
    options = e->EncodingOptions ? *e->EncodingOptions : session_options;
    pthread_mutex_unlock(&lock);
    clear(e);
    snprintf(code, sizeof code, "%02d", encode(e, &options));
    memcpy(e->ReturnCode, code, 2);
    return 100 + atoi(code);
}

/* ---- NCOALink lists ---- */

/* A list starts under an NCOALink PAF (processing acknowledgement form) licence on file; none is on
 * file here, so no list is ever started. */
int32_t StartListStdCall(const char *name, const TEncodingOptions *options)
{
    char list[256];
    upper(list, sizeof list, name);
    if (!*list)
        return fail(30, "List name was not specified");
    return fail(33, "FENTARO PAF database ID %d is not on file", options ? options->FentaroPafId : 0);
}

int32_t ResetListCountsStdCall(const char *name)
{
    return fail(23, "List name %s is not active", name ? name : "");
}

/* The started lists' names, each ending CR LF: none. */
int32_t ListsStdCall(char *names, int32_t *size, int32_t *count)
{
    *size = *count = 0;
    if (names)
        *names = 0;
    return 0;
}

int32_t LastErrorStdCall(char *text, int32_t *length)
{
    if (text && *length > 0)
        snprintf(text, *length, "%s", last_error);
    *length = strlen(last_error);
    return 0;
}

/* ---- kernel32 ---- */

/* A Windows library name is loaded as lib<name>.so, from its folder or, for a bare name, from this
 * library's own; a failure leaves its reason in errno, which Mono keeps as the last Win32 error. */
void *LoadLibraryEx(const char *name, void *file, int32_t flags)
{
    char path[4096], library[256];
    const char *slash = strrchr(name, '/');
    size_t length;
    snprintf(library, sizeof library, "lib%s", slash ? slash + 1 : name);
    length = strlen(library);
    if (length > 4 && !strcasecmp(library + length - 4, ".dll"))
        library[length - 4] = 0;
    strcat(library, ".so");
    if (slash)
        snprintf(path, sizeof path, "%.*s%s", (int)(slash - name + 1), name, library);
    else
        beside(path, sizeof path, library);
    void *module = dlopen(path, RTLD_NOW);
    if (!module)
        errno = ENOENT;
    return module;
}

intptr_t FreeLibrary(void *module)
{
    return module && dlclose(module) == 0;
}

int32_t FormatMessageA(int32_t flags, int32_t source, int32_t id, int32_t language, char *buffer, int32_t size, int32_t arguments)
{
    if (!(flags & 0x1000) || !buffer || size <= 0) /* FORMAT_MESSAGE_FROM_SYSTEM */
        return 0;
    snprintf(buffer, size, "%s. ", strerror(id));
    return strlen(buffer);
}
