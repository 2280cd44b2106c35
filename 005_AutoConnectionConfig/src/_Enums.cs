/*
 * Defines tree depth levels and dialog exit codes.
 */
namespace AutoConnectionConfig
{
    public enum eTreeLevel
    {
        kRoot = 0,
        kGeneral = 1,
        /// <summary>
        /// Unnumbered members follow on from kGeneral: kProfile is 2, kCategory 3, kConfiguration
        /// 4.
        /// </summary>
        kProfile,
        kCategory,
        kConfiguration
    };

    public enum ExitStatus
    {
        eOk = 1, //ok
        eCancel = 0,
        eUseConfiguration = 2 //Use configuration for AutoConnection
    }
    ;
}
