/*
 * Changes an existing AutoCAD ribbon command button and re-applies the current workspace through a
 * COM-visible class. A button is looked up by ID, and its text, tooltip and macro are replaced
 * when new values are given. Its two images are read as bitmap resources from a DLL that is loaded
 * only as data. Each bitmap passes through ConvertBitmap, which re-encodes it as a WPF image, and
 * then through MakeTransparentBitmap, which clears the alpha of pixels with color 192,192,192. The
 * workspace refresh queues a WSCURRENT command to AutoCAD as an AutoLISP expression, and errors in
 * image loading and refreshing are swallowed.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Ribbon;
using Autodesk.Windows;
using RibbonPanel = Autodesk.Windows.RibbonPanel;
using RibbonTab = Autodesk.Windows.RibbonTab;
using PixelFormat = System.Windows.Media.PixelFormat;

namespace AstCUIHandler
{
    /// <summary>
    /// Exposed to COM under this GUID through the IAstRibbonHandler1 interface.
    /// </summary>
    [Guid("F0945D63-751B-4566-8E4D-8E889C412490")]
    [ComVisible(true)]
    public class AstRibbonHandler : IAstRibbonHandler1
    {
        /// <summary>
        /// Flag for LoadLibraryEx that maps a module only so its resources can be read, without
        /// running its code.
        /// </summary>
        const int LOAD_LIBRARY_AS_DATAFILE = 2;
        [DllImport("kernel32.dll")]
        private static extern IntPtr LoadLibraryEx(string lpFileName, IntPtr hFile, uint dwFlags);

        [DllImport("kernel32.dll")]
        private static extern bool FreeLibrary(IntPtr hModule);

        /// <summary>
        /// Entry point exported by acad.exe that queues an AutoLISP expression for later evaluation
        /// by AutoCAD.
        /// </summary>
        [DllImport("acad.exe", CharSet = CharSet.Ansi, CallingConvention = CallingConvention.Cdecl, EntryPoint = "ads_queueexpr")]
        private static extern int ads_queueexpr(
        byte[] command);
        //默认构造函数
        public AstRibbonHandler()
        {
            //do nothing here
        }
        /// <summary>
        /// 新实现：替换tab下给定位置的ribbon按钮，可指定它的新图片、新名称、新帮助和新宏
        /// </summary>
        /// <param name="sRibbonButtonID">需替换的按钮ID</param>
        /// <param name="sNewSmallBitmap">新小图片名</param>
        /// <param name="sNewLargeBitmap">新大图片名</param>
        /// <param name="sNewName">新按钮名称</param>
        /// <param name="sNewDescription">新按钮描述</param>
        /// <param name="sNewCommandMacro">新按钮命令</param>
        public void ReplaceToolbarRibbon(string sRibbonButtonID, string sResourceDllName, string sNewSmallBitmap, string sNewLargeBitmap,
            string sNewName, string sNewDescription, string sNewCommandMacro)
        {
            // RibbonPaletteSet is null when no ribbon is shown, and in that case the method
            // returns without changing anything.
            RibbonControl sRibbonControl = RibbonServices.RibbonPaletteSet == null ? null : RibbonServices.RibbonPaletteSet.RibbonControl;
            if (sRibbonControl == null)//非ribbon界面下不执行
            {
                return;
            }
            RibbonPanel sItemPanel;
            RibbonTab sItemTab;
            RibbonItem sItem = sRibbonControl.FindItem(sRibbonButtonID, true, out sItemPanel, out sItemTab);
            // Items that are not found, or that are found but are not a RibbonCommandButton, are
            // left untouched. Null or empty arguments likewise keep the current text, tooltip,
            // macro or images.
            if (sItem != null && sItem is Autodesk.AutoCAD.Ribbon.RibbonCommandButton)
            {
                if (string.IsNullOrEmpty(sNewName) == false)
                {
                    sItem.Text = sNewName;
                }
                if (string.IsNullOrEmpty(sNewDescription) == false)
                {
                    sItem.ToolTip = sNewDescription;
                }
                sRibbonControl.UpdateLayout();//这句必须加，否则UAC相关功能异常
                if (string.IsNullOrEmpty(sNewCommandMacro) == false)
                {
                    (sItem as RibbonCommandButton).Macro = sNewCommandMacro;
                }
                // Images are replaced only as a pair. Both names must be given and both bitmaps
                // must convert, otherwise neither image changes.
                if (string.IsNullOrEmpty(sNewSmallBitmap) == false && string.IsNullOrEmpty(sNewLargeBitmap) == false)
                {
                    // Both resource bitmaps are read through this module handle, which is released
                    // after the conversions. The final images are built from copied pixel arrays,
                    // so they no longer depend on the module.
                    IntPtr resourcedll = LoadLibraryEx(sResourceDllName, IntPtr.Zero, LOAD_LIBRARY_AS_DATAFILE);
                    // Get bitmap form dll resources
                    try
                    {
                        BitmapSource sSmallBitmap = ConvertBitmap(Bitmap.FromResource(resourcedll, sNewSmallBitmap));
                        BitmapSource sLargeBitmap = ConvertBitmap(Bitmap.FromResource(resourcedll, sNewLargeBitmap));
                        if (sSmallBitmap != null && sLargeBitmap != null)
                        {
                            sItem.Image = sSmallBitmap;
                            sItem.LargeImage = sLargeBitmap;
                        }
                    }
                    catch (System.Exception ex)
                    {
                        //catch掉错误防止autocad意外死掉
                    }
                    FreeLibrary(resourcedll);//free the loaded resource
                }
            }
        }
        /// <summary>
        /// convert a Bitmap to a BitmapSource
        /// </summary>
        /// <param name="dImg"></param>
        /// <returns></returns>
        static BitmapSource ConvertBitmap(System.Drawing.Bitmap dImg)
        {
            // The GDI+ bitmap is written to a BMP stream, and its bytes are copied into a second
            // stream that feeds the WPF BitmapImage.
            MemoryStream stream = new MemoryStream();
            dImg.Save(stream, ImageFormat.Bmp);
            BitmapImage bitmap = new BitmapImage();
            bitmap.BeginInit();
            bitmap.StreamSource = new MemoryStream(stream.ToArray());
            bitmap.EndInit();
            // Pixels whose color is 192,192,192 become fully transparent in the returned image.
            BitmapSource bitmapSource = MakeTransparentBitmap(bitmap, System.Drawing.Color.FromArgb(192, 192, 192));
            return bitmapSource;
        }
        /// <summary>
        /// replace the transparent color with the background color of the skin
        /// </summary>
        /// <param name="sourceImage"></param>
        /// <param name="transparentColor"></param>
        /// <returns></returns>
        static BitmapSource MakeTransparentBitmap(BitmapSource sourceImage, System.Drawing.Color transparentColor)
        {
            // Convert if the image Bitmap isn't in the required dormat
            if (sourceImage.Format != PixelFormats.Bgra32)
            {
                // Converting to Bgra32 guarantees four bytes per pixel in blue, green, red, alpha
                // order, which the loop below depends on.
                sourceImage = new FormatConvertedBitmap(sourceImage, PixelFormats.Bgra32, null, 0);
            }
            // Get the pixel information from the sourceImage
            int stride = (sourceImage.PixelWidth * sourceImage.Format.BitsPerPixel) / 8;
            // Stride is the number of bytes per row. A 16-pixel-wide Bgra32 image gives 16*32/8 =
            // 64, so 16 rows need a 1024-byte buffer.
            byte[] pixels = new byte[sourceImage.PixelHeight * stride];
            sourceImage.CopyPixels(pixels, stride, 0);
            // Replace the transparentColor with transparent
            byte bR = transparentColor.R;
            byte bG = transparentColor.G;
            byte bB = transparentColor.B;

            // The index advances one pixel (4 bytes) at a time. Offsets 0, 1 and 2 are blue, green
            // and red, and offset 3 is alpha.
            for (int i = 0; i < sourceImage.PixelHeight * stride; i += (sourceImage.Format.BitsPerPixel / 8))
            {
                if (pixels[i] == bB
                    && pixels[i + 1] == bG
                    && pixels[i + 2] == bR)
                {
                    // Only alpha is zeroed, and the color bytes keep their values.
                    pixels[i + 3] = 0;
                }
            }
            // Create a new Bitmap from the modified pixel data
            BitmapSource newBitmap = BitmapSource.Create(sourceImage.PixelWidth, sourceImage.PixelHeight,
                     sourceImage.DpiX, sourceImage.DpiY, PixelFormats.Bgra32, sourceImage.Palette, pixels, stride);

            // The new image reuses the size, DPI and palette of the converted source, so its
            // dimensions match the resource bitmap.
            return newBitmap;
        }
        /// <summary>
        /// 刷新当前工作空间
        /// </summary>
        public void RefreshCurrentWorkspace()
        {
            try
            {
                // WSCURRENT holds the name of the active workspace.
                string workspace = (string)Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("WSCURRENT");
                if (workspace != null)
                {
                    // The name is placed inside an AutoLISP string, so backslashes are doubled and
                    // double quotes are escaped. For example, a name My"WS becomes My\"WS.
                    workspace = workspace.Replace("\\", "\\\\").Replace("\"", "\\\"");
                }
                UnicodeEncoding utEncoding = new UnicodeEncoding();
                // Setting WSCURRENT to the workspace that is already active re-applies it, which
                // is how this method refreshes it. The expression is encoded as UTF-16
                // little-endian bytes that end in a null character.
                ads_queueexpr(utEncoding.GetBytes("(Command \"WSCURRENT\"  \"" + workspace + "\")\0"));
            }
            catch (System.Exception ex)
            {
                //防止错误导致cad死亡
            }
        }
    }
}
