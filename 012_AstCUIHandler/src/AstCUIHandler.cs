/*
 * Removes partial customization files from AutoCAD's main customization file when their file names
 * start with a given prefix. The main file is found through the MENUNAME system variable and
 * opened first as .cui, then as .cuix. If neither opens, the call does nothing. Matching entries
 * are gathered first and removed afterward, and the file is saved only when something changed.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.Windows;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Customization;
using Autodesk.AutoCAD.Ribbon;
using Autodesk.Windows;

namespace AstCUIHandler
{
    /// <summary>
    /// 自定义CUI设置实现类
    /// </summary>
    [Guid("4FBC7548-1ED8-442d-83FD-C6DD3634C9CC")]
    public class AstCUIHandler : ICUIHandler
    {
        //默认构造函数
        public AstCUIHandler()
        {
            //do nothing here
        }
        /// <summary>
        /// 获取CUI文件名称
        /// </summary>
        /// <param name="strFilePath">CUI文件路径</param>
        /// <returns></returns>
        private string GetFileName(string strFilePath)
        {
            // Only a backslash counts as a separator, so a path with no backslash comes back
            // whole. For example, "d:\menus\AstTools.cuix" gives "AstTools.cuix".
            int index = strFilePath.LastIndexOf('\\');
            if (index < 0)
            {
                return strFilePath;
            }
            string strName = strFilePath.Substring(index + 1);
            return strName;
        }
        /// <summary>
        /// 内部实现：移除所有以某关键字打头的CUI
        /// </summary>
        /// <param name="strFilter">关键字</param>
        public void UnloadPartialCUIsStartingWith(String strFilter)
        {
            string strCurCuix = (string)Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("MENUNAME");

            CustomizationSection cszSec = null;
            bool bFail = true;
            string strCui;
            try
            {
                // MENUNAME holds the path without an extension, so each supported extension is
                // appended and tried in turn.
                strCui = strCurCuix + ".cui";
                cszSec = new CustomizationSection(strCui);
                bFail = false;
            }
            catch (System.Exception ex)
            {
                //这里必须catch否则AutoCAD自身的CUI加载机制失效
            }
            if (bFail == true)
            {
                try
                {
                    string strCuix;
                    strCuix = strCurCuix + ".cuix";
                    cszSec = new CustomizationSection(strCuix);
                    bFail = false;
                }
                catch (System.Exception ex)
                {
                    //这里必须catch否则AutoCAD自身的CUI加载机制失效
                }
            }
            if (bFail == true)
            {
                return;
            }
            // Both the filter and each file name are lowercased, which makes the prefix test
            // ignore case. An empty filter matches every partial file, because IndexOf of an empty
            // string returns 0.
            strFilter = strFilter.ToLower();
            ArrayList amArr = new ArrayList();
            foreach (string en in cszSec.PartialCuiFiles)
            {
                string strTmpName;
                strTmpName = GetFileName(en);
                strTmpName = strTmpName.ToLower();
                // IndexOf returning 0 means the name begins with the filter. With filter "Ast",
                // "asttools.cuix" matches but "myast.cuix" does not.
                if (strTmpName.IndexOf(strFilter) == 0)
                {
                    amArr.Add(en);
                }
            }
            int iCount = amArr.Count;
            if (iCount > 0)
            {
                // Removal happens in a second pass so that PartialCuiFiles is not altered while it
                // is being enumerated.
                foreach (object en in amArr)
                {
                    cszSec.RemovePartialMenu(en.ToString());
                }
                if (cszSec.IsModified)
                {
                    cszSec.Save();
                }
            }
        }
    };
}
