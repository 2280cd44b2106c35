/*
 * Declares the two COM interfaces, each with a fixed GUID. Callers use them to reach the
 * prefix-based partial customization unloading of AstCUIHandler and the ribbon button replacement
 * of AstRibbonHandler.
 */
using System;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Customization;
using System.Runtime.InteropServices;

namespace AstCUIHandler
{
    /// <summary>
    /// Implemented by AstCUIHandler. Callers pass a file-name prefix, which is compared without
    /// regard to case.
    /// </summary>
    [Guid("BE58DF57-03E4-4f9b-9D42-8CB2C80FE6F3")]
    public interface ICUIHandler
    {
        /// <summary>
        /// 移除所有以某关键字打头的CUI
        /// </summary>
        /// <param name="strFilter">关键字</param>
        void UnloadPartialCUIsStartingWith(String strFilter);
    };

    /// <summary>
    /// Implemented by AstRibbonHandler. sResourceDllName names the DLL whose bitmap resources
    /// supply the new images, and RefreshCurrentWorkspace is not declared in this interface.
    /// </summary>
    [Guid("02D779F9-DB04-42cf-B39D-277A4F94203B")]
    public interface IAstRibbonHandler1
    {
        /// <summary>
        /// 替换tab下给定位置的ribbon按钮，可指定它的新图片、新名称、新帮助和新宏
        /// </summary>
        /// <param name="sRibbonButtonID">需替换的按钮ID</param>
        /// <param name="sNewSmallBitmap">新小图片名</param>
        /// <param name="sNewLargeBitmap">新大图片名</param>
        /// <param name="sNewName">新按钮名称</param>
        /// <param name="sNewDescription">新按钮描述</param>
        /// <param name="sNewCommandMacro">新按钮命令</param>
        void ReplaceToolbarRibbon(string sRibbonButtonID, string sResourceDllName, string sNewSmallBitmap, string sNewLargeBitmap,
            string sNewName, string sNewDescription, string sNewCommandMacro);
    }
}
