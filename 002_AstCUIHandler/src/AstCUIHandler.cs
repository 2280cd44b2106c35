/*
 * Removes from the main customization file named by the MENUNAME system variable every partial
 * customization file whose file name starts with a given text, ignoring case.
 * UnloadPartialCUIsStartingWith first opens the main file as .cui and otherwise as .cuix. It then
 * compares each partial file's name, with its path removed by GetFileName, against the filter,
 * removes the matches and saves only if that changed the section.
 */
using System;
using System.Runtime.InteropServices;
using System.Collections;
using System.Collections.Specialized;

namespace AstCUIHandler
{
    [Guid("BE58DF57-03E4-4f9b-9D42-8CB2C80FE6F3")]
    public interface ICUIHandler {
        void UnloadPartialCUIsStartingWith(string strFilter);
    }

    [Guid("4FBC7548-1ED8-442d-83FD-C6DD3634C9CC")]
    public class AstCUIHandler : ICUIHandler
    {
        /// <summary>
        /// AstCUIHandler contructor
        /// </summary>
        public AstCUIHandler()
            : base()
        { }

        /// <summary>
        /// Returns the text after the last backslash, so C:\menus\ast_tools.cuix gives
        /// ast_tools.cuix; a path with no backslash is returned whole.
        /// </summary>
        private string GetFileName(string strFilePath) {
            int begin = strFilePath.LastIndexOf('\\');
            if (begin < 0) {
                return strFilePath;
            }
            return strFilePath.Substring(begin + 1);
        }

        /// <summary>
        /// Unloads partialcuis starting with this name
        /// </summary>
        /// <param name="strFilter">filter to use</param>
        /// <returns>void</returns>
        public void UnloadPartialCUIsStartingWith(string strFilter) {
            string sMenuName = (string)Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("MENUNAME");
            Autodesk.AutoCAD.Customization.CustomizationSection oFileSection = null;
            bool bNeedRead = true;
            string sFilePath;

            // A failed open of the .cui file is swallowed so the .cuix name can be tried next;
            // bNeedRead stays true until one of the two opens succeeds.
            try {
                sFilePath = sMenuName + ".cui";
                oFileSection = new Autodesk.AutoCAD.Customization.CustomizationSection(sFilePath);
                bNeedRead = false;
            }
            catch (System.Exception) { }

            if (bNeedRead) {
                try {
                    sFilePath = sMenuName + ".cuix";
                    oFileSection = new Autodesk.AutoCAD.Customization.CustomizationSection(sFilePath);
                    bNeedRead = false;
                }
                catch (System.Exception) { }
            }
            if (bNeedRead) {
                //Assumption, that this is no interface based client. Don't need unloading
                return;
            }
            // Both sides are lowercased so the prefix test ignores case; IndexOf returning 0 means
            // the name starts with the filter, and an empty filter matches every file.
            strFilter = strFilter.ToLower();
            System.Collections.ArrayList oFilesToUnload = new System.Collections.ArrayList();

            foreach (string strFile in (StringCollection)oFileSection.PartialCuiFiles) {
                string sFileName = GetFileName(strFile).ToLower();
                if (sFileName.IndexOf(strFilter) == 0) {
                    oFilesToUnload.Add(strFile);
                }
            }
            // Matches are gathered first, so PartialCuiFiles is fully enumerated before any
            // removal starts.
            int fileCount = oFilesToUnload.Count;
            if (fileCount > 0) {
                foreach (string strFile in oFilesToUnload) {
                    oFileSection.RemovePartialMenu(strFile);
                }
                if (oFileSection.IsModified) {
                    oFileSection.Save();
                }
            }
        }
    }
}
