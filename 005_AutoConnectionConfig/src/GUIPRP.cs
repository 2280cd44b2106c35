/*
 * Gathers the prompt numbers of the category editor as named constants, so its labels are fetched
 * by name instead of by raw number.
 */
namespace AutoConnectionConfig
{
    /// <summary>
    /// GUI prompt numbers (ErrorMessages, ErrorClass 'GUI', ErrorType 'PRP') of the category editor,
    /// read with dbReaderUtility.get_GUIPRP.
    /// </summary>
    internal static class GUIPRP
    {
        public const int AutoConnectionConfig_OneCategory_SortBy = 35124;
        public const int AutoConnectionConfig_OneCategory_View = 35125;
        public const int AutoConnectionConfig_OneCategory_UseFilter = 35126;
        public const int AutoConnectionConfig_Filter = 35127;
        public const int AutoConnectionConfig_Category_MoveUp = 35128;
        public const int AutoConnectionConfig_Category_MoveDown = 35129;
        public const int All = 35130;
        public const int AutoConnectionConfig_Category_InputSet = 35131;
        public const int AutoConnectionConfig_Category_InputSetFilter = 35132;
        public const int AutoConnectionConfig_Category_Rule = 35133;
        public const int AutoConnectionConfig_Category_ObjectOrder = 35134;
        public const int AutoConnectionConfig_Category_DefaultSettings = 35135;
        /// <summary>
        /// The numbering jumps from 35135 to 35142 here. Each constant must equal the number of the
        /// prompt it reads, so the gap cannot be closed by renumbering.
        /// </summary>
        public const int AutoConnectionConfig_Category_Add = 35142;
        public const int AutoConnectionConfig_Category_Delete = 35143;
    }
}
