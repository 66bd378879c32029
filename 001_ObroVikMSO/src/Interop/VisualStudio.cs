// The Visual Studio automation objects that the add-in module's designer uses (project, its
// properties and configurations, the solution and its build), declared by the framework itself
// with the IIDs and DispIds of the EnvDTE type library. Only the members the designer uses.
using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    [ComImport]
    [GuidAttribute("866311E6-C887-4143-9833-645F5B93F6F1")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IVSProject
    {
        [DispId(200)]
        object DTE { get; }
        [DispId(201)]
        string Kind { get; }
        [DispId(203)]
        IVSProperties Properties { get; }
        [DispId(204)]
        string UniqueName { get; }
        [DispId(209)]
        string FullName { get; }
        [DispId(213)]
        IVSConfigurationManager ConfigurationManager { get; }
        [DispId(215)]
        void Save(string FileName);
    }

    [ComImport]
    [GuidAttribute("4CC8CCF5-A926-4646-B17F-B4940CAED472")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IVSProperties
    {
        /// <summary>
        /// Index is 1-based, or the property's name.
        /// </summary>
        [DispId(0)]
        IVSProperty Item(object index);
        [DispId(40)]
        int Count { get; }
    }

    [ComImport]
    [GuidAttribute("7B988E06-2581-485E-9322-04881E0600D0")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IVSProperty
    {
        [DispId(0)]
        object Value { get; set; }
        [DispId(40)]
        string Name { get; }
    }

    [ComImport]
    [GuidAttribute("9043FDA1-345B-4364-900F-BC8598EB8E4F")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IVSConfigurationManager
    {
        [DispId(0)]
        IVSConfiguration Item(object index, string Platform);
        [DispId(3)]
        int Count { get; }
        [DispId(13)]
        IVSConfiguration ActiveConfiguration { get; }
    }

    [ComImport]
    [GuidAttribute("90813589-FE21-4AA4-A2E5-053FD274E980")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IVSConfiguration
    {
        [DispId(3)]
        string ConfigurationName { get; }
        [DispId(4)]
        string PlatformName { get; }
        [DispId(7)]
        IVSProperties Properties { get; }
    }

    [ComImport]
    [GuidAttribute("26F6CC4B-7A48-4E4D-8AF5-9E960232E05F")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IVSSolution
    {
        [DispId(38)]
        IVSSolutionBuild SolutionBuild { get; }
    }

    [ComImport]
    [GuidAttribute("A3C1C40C-9218-4D4C-9DAA-075F64F6922C")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IVSSolutionBuild
    {
        [DispId(3)]
        IVSSolutionConfiguration ActiveConfiguration { get; }
        /// <summary>
        /// Builds one project in the named solution configuration; WaitForBuildToFinish makes
        /// the call return only when the build is done.
        /// </summary>
        [DispId(14)]
        void BuildProject(string SolutionConfiguration, string ProjectUniqueName, bool WaitForBuildToFinish);
    }

    [ComImport]
    [GuidAttribute("60AAAD75-CB8D-4C62-9959-24D6A6A50DE7")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IVSSolutionConfiguration
    {
        [DispId(0)]
        string Name { get; }
    }
}
