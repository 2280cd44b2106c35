/*
 * Changes the caption, tooltip, macro and images of AutoCAD ribbon command buttons, and can set
 * the current workspace again. Each ReplaceToolbarRibbon call stores its arguments as a RibbonData
 * entry in m_RibbonData. If the ribbon palette set already exists, the pending entries are applied
 * at once; otherwise RibbonPaletteSetCreated is subscribed and its handler applies them when the
 * ribbon appears. DoReplaceToolbarRibbon works through the pending entries and then clears the
 * list. Button images are read from a resource DLL loaded as data, turned into WPF bitmaps, and
 * made transparent where pixels are RGB 192,192,192.
 */
using System;
using System.IO;
using System.Drawing;
using System.Drawing.Imaging;
using System.Runtime.InteropServices;
using System.Collections;
using System.Text;
using Autodesk.AutoCAD.Ribbon;
using Autodesk.Windows;
using System.Windows.Media.Imaging;
using System.Windows;

namespace AstCUIHandler
{
    [Guid("02D779F9-DB04-42cf-B39D-277A4F94203B")]
      public interface IAstRibbonHandler1
    {
        void ReplaceToolbarRibbon(string sRibbonButtonID, string sResourceDllName, string sNewSmallBitmap, string sNewLargeBitmap, string sNewName, string sNewDescription, string sNewCommandMacro);
    }

    /// <summary>
    /// Holds one ReplaceToolbarRibbon request until a ribbon control is available; an empty name,
    /// description or macro leaves that button property unchanged.
    /// </summary>
    internal class RibbonData
    {
        public string sRibbonButtonID;
        public string sResourceDllName;
        public string sNewSmallBitmap;
        public string sNewLargeBitmap;
        public string sNewName;
        public string sNewDescription;
        public string sNewCommandMacro;

        public RibbonData(string _sRibbonButtonID, string _sResourceDllName, string _sNewSmallBitmap, string _sNewLargeBitmap, string _sNewName, string _sNewDescription, string _sNewCommandMacro)
        {
            sRibbonButtonID = _sRibbonButtonID;
            sResourceDllName = _sResourceDllName;
            sNewSmallBitmap = _sNewSmallBitmap;
            sNewLargeBitmap = _sNewLargeBitmap;
            sNewName = _sNewName;
            sNewDescription = _sNewDescription;
            sNewCommandMacro = _sNewCommandMacro;
        }


    }
    [Guid("F0945D63-751B-4566-8E4D-8E889C412490")]
    [ComVisible(true)]
    public class AstRibbonHandler : IAstRibbonHandler1  
    {
        /// <summary>
        /// Win32 flag that maps the module only to read its resources, without running its code.
        /// </summary>
        private const int LOAD_LIBRARY_AS_DATAFILE = 2;

        [DllImport("kernel32.dll")]
        static extern IntPtr LoadLibraryEx(string lpFileName, IntPtr hFile, uint dwFlags);

        [DllImport("kernel32.dll")]
        static extern bool FreeLibrary(IntPtr hModule);

        /// <summary>
        /// Queues an AutoLISP expression for AutoCAD to evaluate; used by RefreshCurrentWorkspace.
        /// </summary>
        [DllImport("acad.exe", CharSet = CharSet.Ansi, CallingConvention = CallingConvention.Cdecl)]
        private static extern int ads_queueexpr(Byte[] command); 

        /// <summary>
        /// Pending RibbonData requests, appended by ReplaceToolbarRibbon and cleared at the end of
        /// each DoReplaceToolbarRibbon pass.
        /// </summary>
        private ArrayList m_RibbonData = new ArrayList();

        public AstRibbonHandler() : base() { }

        public void ReplaceToolbarRibbon(string sRibbonButtonID, string sResourceDllName, string sNewSmallBitmap, string sNewLargeBitmap, string sNewName, string sNewDescription, string sNewCommandMacro)
        {
            Autodesk.Windows.RibbonControl rc = null;
            RibbonPaletteSet rps = RibbonServices.RibbonPaletteSet;
            if (rps != null)
            {
                rc = rps.RibbonControl;
            }
            else
            {
                // With no ribbon yet, the request is still queued below and is applied when the
                // palette set is created; each such call adds another subscription.
                RibbonServices.RibbonPaletteSetCreated += new EventHandler(RibbonServices_RibbonPaletteSetCreated);
            }
            RibbonData Data = new RibbonData(sRibbonButtonID, sResourceDllName, sNewSmallBitmap, sNewLargeBitmap, sNewName, sNewDescription, sNewCommandMacro);
            m_RibbonData.Add(Data);


            if (rc == null)
                return;

            DoReplaceToolbarRibbon(rc);
        }

        void RibbonServices_RibbonPaletteSetCreated(object sender, EventArgs e)
        {
            // Unsubscribes first so this handler runs once per subscription; entries queued before
            // the ribbon existed are applied here.
            RibbonServices.RibbonPaletteSetCreated -= RibbonServices_RibbonPaletteSetCreated;
            Autodesk.Windows.RibbonControl rc = null;
            RibbonPaletteSet rps = RibbonServices.RibbonPaletteSet;
            if (rps != null)
                rc = rps.RibbonControl;

            if (rc == null)
                return;

            DoReplaceToolbarRibbon(rc);

        }

        public void DoReplaceToolbarRibbon(Autodesk.Windows.RibbonControl ribbonControl)
        {
            if (ribbonControl == null)
                return;
            try
            {
                foreach (RibbonData Data in m_RibbonData)
                {
                    Autodesk.Windows.RibbonPanel pane;
                    Autodesk.Windows.RibbonTab tab;
                    // Only items that are RibbonCommandButton are changed; an ID that is not found
                    // leaves its entry without effect.
                    Autodesk.Windows.RibbonItem item = ribbonControl.FindItem(Data.sRibbonButtonID, true, out pane, out tab);
                    if ((item != null) && (item is RibbonCommandButton))
                    {
                        if (!string.IsNullOrEmpty(Data.sNewName))
                            item.Text = Data.sNewName;
                        if (!string.IsNullOrEmpty(Data.sNewDescription))
                            item.ToolTip = Data.sNewDescription;
                        ribbonControl.UpdateLayout();
                        if (!string.IsNullOrEmpty(Data.sNewCommandMacro))
                            ((Autodesk.AutoCAD.Ribbon.RibbonCommandButton)item).Macro = Data.sNewCommandMacro;
                        // Images are replaced only when both a small and a large resource name are
                        // given.
                        if (!string.IsNullOrEmpty(Data.sNewSmallBitmap) && !string.IsNullOrEmpty(Data.sNewLargeBitmap))
                            ReplaceImages(item, Data);
                    }
                }
            }
            catch (Exception) { }
            // The catch ends the pass at the first entry that throws, and this clear still drops
            // that entry and any after it, so no request is retried.
            m_RibbonData.Clear();
        }

        // The WPF imaging stays out of DoReplaceToolbarRibbon: where PresentationCore is missing
        // (mono), only this method fails when it is compiled, and the caption, tooltip and macro
        // changes are still made.
        static void ReplaceImages(Autodesk.Windows.RibbonItem item, RibbonData Data)
        {
            // The DLL is loaded as data so Bitmap.FromResource can read its bitmap resources by
            // name.
            IntPtr hModule = LoadLibraryEx(Data.sResourceDllName, IntPtr.Zero, LOAD_LIBRARY_AS_DATAFILE);
            try
            {
                BitmapSource oSmallBitmap = ConvertBitmap(System.Drawing.Bitmap.FromResource(hModule, Data.sNewSmallBitmap));
                BitmapSource oLargeBitmap = ConvertBitmap(System.Drawing.Bitmap.FromResource(hModule, Data.sNewLargeBitmap));
                // Both bitmaps must convert before either image is set, so a button never gets
                // only one of the pair.
                if ((oSmallBitmap != null) && (oLargeBitmap != null))
                {
                    item.Image = oSmallBitmap;
                    item.LargeImage = oLargeBitmap;
                }
            }
            catch (Exception) { }
            // Runs after a failure too, because the catch above swallows exceptions.
            FreeLibrary(hModule);
        }

        static BitmapSource ConvertBitmap( Bitmap dImg )
        {
            // The GDI+ bitmap is encoded as BMP in memory and decoded again through BitmapImage; a
            // fresh stream over the byte copy starts at position zero, while ms is left at its end
            // after Save.
            System.IO.MemoryStream ms = new System.IO.MemoryStream();
            dImg.Save(ms, ImageFormat.Bmp);
            System.Windows.Media.Imaging.BitmapImage biSourceImage = new System.Windows.Media.Imaging.BitmapImage();
            biSourceImage.BeginInit();
            biSourceImage.StreamSource = new System.IO.MemoryStream(ms.ToArray());
            biSourceImage.EndInit();
            return MakeTransparentBitmap(biSourceImage, Color.FromArgb(192, 192, 192));
        }

        static BitmapSource MakeTransparentBitmap(BitmapSource sourceImage, Color transparentColor)
        {
            // Convert if the source not in Bgra32 format
            if (sourceImage.Format != System.Windows.Media.PixelFormats.Bgra32)
                sourceImage = new System.Windows.Media.Imaging.FormatConvertedBitmap(sourceImage, System.Windows.Media.PixelFormats.Bgra32, null, 0);

            // Stride - is the number of bytes in one line in the image
            int nBytesPerPixel = sourceImage.Format.BitsPerPixel / 8;
            // After conversion to Bgra32 a pixel is 4 bytes, so a 16 by 16 image has a stride of
            // 64 and a 1024-byte buffer.
            int nStride = sourceImage.PixelWidth * sourceImage.Format.BitsPerPixel / 8;

            // Initialize array that will contain all the source image bytes
            byte[] imageFromBuffer = new byte[sourceImage.PixelHeight * nStride];
            sourceImage.CopyPixels(imageFromBuffer, nStride, 0);

            // Replace all the pixels of the given transparentColor with a zero alpha, thus making them transparent

            byte transparentColor_r = transparentColor.R;
            byte transparentColor_g = transparentColor.G;
            byte transparentColor_b = transparentColor.B;


             // Steps one pixel at a time; Bgra32 stores blue, green, red, alpha, so offsets 0 to 2
             // are compared with the colour and offset 3 is the alpha set to zero, while other
             // pixels keep their alpha.
             for (int i = 0; i < sourceImage.PixelHeight * nStride; i += nBytesPerPixel)
            {
                if (imageFromBuffer[i] == transparentColor_b && imageFromBuffer[i + 1] == transparentColor_g && imageFromBuffer[i + 2] == transparentColor_r)
                {
                    imageFromBuffer[i + 3] = 0;
                }
            }

            // Create new image from the buffer

            BitmapSource result = BitmapSource.Create(sourceImage.PixelWidth, sourceImage.PixelHeight, sourceImage.DpiX, sourceImage.DpiY, System.Windows.Media.PixelFormats.Bgra32, sourceImage.Palette, imageFromBuffer, nStride);
            return result;
        }

        /// <summary>
        /// Queues a WSCURRENT command that sets the workspace to the one already current, which
        /// AutoCAD runs when it evaluates the queued expression; any exception is swallowed.
        /// </summary>
        public void RefreshCurrentWorkspace()
        {
            try
            {
                string sCurrentWorkspace = (string)Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("WSCURRENT");
                {
                    UnicodeEncoding converter = new UnicodeEncoding();
                    // Backslashes and double quotes are escaped for the LISP string literal, so
                    // A"B becomes A\"B and A\B becomes A\\B; a null name becomes an empty string.
                    string sEscapedWorkspace = (sCurrentWorkspace ?? string.Empty).Replace("\\", "\\\\").Replace("\"", "\\\"");

                    // A null character is appended to end the expression before it is encoded.
                    ads_queueexpr(converter.GetBytes("(Command \"WSCURRENT\"  \"" + sEscapedWorkspace + "\")" + "\0"));
                }
            }
            catch (System.Exception) { }

        }

    }
}
