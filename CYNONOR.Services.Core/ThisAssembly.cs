/*
 * Build constants giving this assembly's name, configuration, version numbers, source commit and
 * release status, readable from code inside the assembly.
 */
using System;

internal static class ThisAssembly
{
    internal const string RootNamespace = "CYNONOR.Services.Core";
    internal const string AssemblyConfiguration = "Release";
    internal const string AssemblyVersion = "1.472.0.0";
    internal const string AssemblyFileVersion = "1.472.2.4877";
    internal const string AssemblyInformationalVersion = "1.472.2+130d87cb59";
    internal const string AssemblyName = "CYNONOR.Services.Core";
    /// <summary>
    /// Built from a UTC tick count as a static readonly field, because a DateTime cannot be
    /// declared const.
    /// </summary>
    internal static readonly System.DateTime GitCommitDate = new DateTime(638622907050000000L, DateTimeKind.Utc);
    internal const string GitCommitId = "130d87cb59ba5860b15d41bcbadeef1ea255b34e";
    internal const bool IsPrerelease = false;
    internal const bool IsPublicRelease = true;
}
