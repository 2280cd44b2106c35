// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib): the enum eRuleExportDataType as the rules
// and design modules use it. Every member name the callers spell is here; names that mean the same
// share a value.
namespace AstSTEELAUTOMATIONLib
{
    /// <summary>Kind of data a rule exports (1 a prompt id, 3 a combo table, 5 a rule table...): the export filer records it with the value.</summary>
    public enum eRuleExportDataType
    {
        eRuleExportDataShared = 0,
        eRuleExportResourceString = 1,
        eRuleExportParamValue = 2,
        eRuleExportCombo = 3,
        eRuleExportProfile = 4,
        eRuleExportAccessData = 5,
        eRuleExportString = 6,
        eRuleExportDialogTitle = 7,
        eRuleExportTextStringResource = 8,
        eRulePropertyCenterExportData = 9,
        kGUIString = 1,
        kODBCTable = 5,
    }
}
