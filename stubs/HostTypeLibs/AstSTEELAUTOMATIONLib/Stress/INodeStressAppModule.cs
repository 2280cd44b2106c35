// Stand-in for the host's stress-module protocol (AstSTEELAUTOMATIONLib): the interfaces a joint
// design module implements so that the host can create it, give it its joint, ask for its pages,
// run CheckJoint / PresizeJoint and read the report file name.
using System;

namespace AstSTEELAUTOMATIONLib
{
    /// <summary>The design module as the host drives it.</summary>
    public partial interface INodeStressAppModule
    {
        StressModuleJoint Joint { get; set; }
        string ModuleName { get; }
        string Standard { get; set; }
        bool DesignEngineAvailable();
        bool GetFeatureName(ref string FeatureName);
        void InvalidFeature(int reserved);
        void GetProcessingModes(out bool bCheckAvailable, out bool bPresizeAvailable, out bool bImportAvailable,
            out bool bExportAvailable, out bool bUseLoadCasesAvailable);
        void GetUserPages(RulePageArray pagesRet, PropertySheetData pPropSheetData);
        void GetUserSettingsPages(RulePageArray pagesSettingsRet, PropertySheetData pPropSheetData);
        void GetUserTorsorsPage(RulePage pageRet);
        void FreeUserPages();
        void FreeUserTorsorsPage();
        eJointStatus CheckJoint();
        eJointStatus PresizeJoint();
        eJointStatus ImportJoint();
        eJointStatus ExportJoint();
        string GetImportName();
        string GetExportName();
        string GetLastReportFilename(bool bQuickReportFilename);
    }

    /// <summary>Extra module members: the joint parameters it uses and the simple-torsor flag.</summary>
    public partial interface INodeStressAppModuleExtension
    {
        void GetUsedParameters(ref Array pUsedParams);
        int RecalculateSimpleMaxTorsor { get; set; }
    }

    /// <summary>Modules that also create the joint (auto connection) show their situation dialog.</summary>
    public partial interface INodeStressAppAutoConnection
    {
        void ShowAutoConnectionSituationPages(bool bReadOnly);
    }
}
