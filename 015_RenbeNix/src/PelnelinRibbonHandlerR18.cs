using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.IO;
using System.Windows.Media.Imaging;
using System.Text;

namespace RenbeNix
{
	/// <summary>
	/// COM interface
	/// </summary>
	[ComVisible(true), Guid("02D779F9-DB04-42cf-B39D-277A4F94203B")]
	public interface IPelnelinRibbonHandler18
	{
		/// <summary>
		/// Empty or null arguments leave the matching button property unchanged.
		/// </summary>
		void ReplaceToolbarRibbon(String sRibbonButtonID, String sResourceDllName, String sNewSmallBitmap, String sNewLargeBitmap, String sNewName, 
			String sNewDescription, String sNewCommandMacro); 
	}

	/// <summary>
	/// COM interface implementation
	/// </summary>
	[ComVisible(true), Guid("1E0A4205-FC27-4057-BD6C-2E5CD639A116")]
	public class PelnelinRibbonHandlerR18 : IPelnelinRibbonHandler18
	{
		// Win32 APIs
		const int LOAD_LIBRARY_AS_DATAFILE = 0x2;

		[DllImport("kernel32.dll")]
		private static extern IntPtr LoadLibraryEx(string lpFileName, IntPtr hFile, uint dwFlags);

		[DllImport("kernel32.dll")]
		private static extern bool FreeLibrary(IntPtr hModule);

		[DllImport("acad.exe", CharSet = CharSet.Ansi, CallingConvention = CallingConvention.Cdecl)]
		private static extern int ads_queueexpr(byte[] command);

		public PelnelinRibbonHandlerR18()
		{
		}

		/// <summary>
		/// Replace existing (out-of-the-box) ribbon panel button from the AutoCAD ribbon bars (all profiles).
		/// The caller can change the ribbon button's caption and functionality.
		/// </summary>
		///
		/// <param name="sRibbonButtonID">Ribbon button ID (numeric or command name)</param>
		/// <param name="sResourceDllName">DLL containing the new resource bitmaps</param>
		/// <param name="sNewSmallBitmap">Resource ID of small (16x16) new image bitmap</param>
		/// <param name="sNewLargeBitmap">Resource ID of large (32x32) new image bitmap</param>
		/// <param name="sNewName">Replacement button caption</param>
		/// <param name="sNewDescription">Replacement button description (tooltip)</param>
		/// <param name="sNewCommandMacro">New command macro</param>
		public void ReplaceToolbarRibbon(String sRibbonButtonID, String sResourceDllName, String sNewSmallBitmap, String sNewLargeBitmap, String sNewName,
			String sNewDescription, String sNewCommandMacro)
		{
			// Every failure is swallowed, so the COM caller never receives an error and cannot
			// tell whether the button changed.
			try
			{
				// Returns quietly when the ribbon has not been created yet, so calling this early
				// changes nothing.
				Autodesk.Windows.RibbonControl ribbon = Autodesk.AutoCAD.Ribbon.RibbonServices.RibbonPaletteSet.RibbonControl;
				if (ribbon == null)
				    return;

				// If loaded
				Autodesk.Windows.RibbonPanel parentPanel;
				Autodesk.Windows.RibbonTab parentTab;
				Autodesk.Windows.RibbonItem buttonItem = ribbon.FindItem(sRibbonButtonID, false, out parentPanel, out parentTab);
				// Only RibbonCommandButton items are changed, because the macro assignment below
				// casts to that type; any other item with this ID is left as it is.
				if ((buttonItem != null) && (buttonItem is Autodesk.AutoCAD.Ribbon.RibbonCommandButton))
				{
					// Replace the existing caption?
					if (sRibbonButtonID == "PELNELIN_TAG1911" && !string.IsNullOrEmpty(sNewName))
					{
						string buttonCaption = buttonItem.Text;
						// With a caption of "A-B-C", Split gives three parts and only "A" is kept,
						// so every text after the first dash is replaced.
						string[] captionParts = buttonCaption.Split('-');
						if (captionParts.Length > 1)
						{
							// If (old-original) has a dash in the name, replace the original-name suffix
							buttonCaption = captionParts[0] + "-" + sNewName;
						}
						else
						{
							// Just append the label (not much better than it was)
							buttonCaption = buttonCaption + "-" + sNewName;
						}
						buttonItem.Text = buttonCaption;
					}
					else if (!string.IsNullOrEmpty(sNewName))
					    buttonItem.Text = sNewName;

					// Replace the existing functionality's macro?
					if (!string.IsNullOrEmpty(sNewCommandMacro))
						((Autodesk.AutoCAD.Ribbon.RibbonCommandButton)buttonItem).Macro = sNewCommandMacro;

					// Replace the existing description??
					if (!String.IsNullOrEmpty(sNewDescription) && buttonItem.ToolTip is Autodesk.Windows.RibbonToolTipBase)
						((Autodesk.Windows.RibbonToolTipBase)buttonItem.ToolTip).Content = sNewDescription;

					// Apply the text changes (macro change is immediate)
					ribbon.UpdateLayout();

					// Replace the existing bitmaps?
					if (!string.IsNullOrEmpty(sNewSmallBitmap) && !string.IsNullOrEmpty(sNewLargeBitmap))
						ReplaceImages(buttonItem, sResourceDllName, sNewSmallBitmap, sNewLargeBitmap);
				}
			}
			catch (System.Exception)
			{
			}
		}

		/// <summary>
		/// The WPF imaging stays out of ReplaceToolbarRibbon: where PresentationCore is missing
		/// (mono), only this method fails when it is compiled, and the caption, tooltip and macro
		/// changes are still made.
		/// </summary>
		private static void ReplaceImages(Autodesk.Windows.RibbonItem buttonItem, String sResourceDllName, String sNewSmallBitmap, String sNewLargeBitmap)
		{
			// Replace the images -- only if we are changing
			IntPtr hModule = LoadLibraryEx(sResourceDllName, IntPtr.Zero, (uint)LOAD_LIBRARY_AS_DATAFILE);

			try
			{
				// .NET uses a Bitmap class for 16-bit images, and BitmapImage is needed for the Ribbon Button
				BitmapSource smallImage = ConvertBitmap(Bitmap.FromResource(hModule, sNewSmallBitmap));
				BitmapSource largeImage = ConvertBitmap(Bitmap.FromResource(hModule, sNewLargeBitmap));
				// A failed load throws into the empty catch, so in that case the
				// button keeps both of its old images.
				if (smallImage != null && largeImage != null)
				{
					buttonItem.Image = smallImage;
					buttonItem.LargeImage = largeImage;
				}
			}
			catch (System.Exception)
			{
			}

			// Free the resource DLL
			FreeLibrary(hModule);
		}

		/// <summary>
		/// Convert a Windows Bitmap object into a BitmapImage object used by the Autodesk.Windows.RibbonButton
		/// </summary>
		/// 
		/// <param name="dImg">(IN) .NET bitmap to convert to a BitmapImage</param>
		/// 
		/// <returns>Converted bitmap (BitmapImage), or null on error</returns>
		private static BitmapSource ConvertBitmap(Bitmap dImg)
		{
			// Avoid having to write the file to the TEMP directory
			System.IO.MemoryStream mem = new System.IO.MemoryStream();
			// Saving as BMP gives bytes that BitmapImage can decode, so no file is written to
			// disk.
			dImg.Save(mem, System.Drawing.Imaging.ImageFormat.Bmp);

			BitmapImage imageMemory = new BitmapImage();
			imageMemory.BeginInit();
			// The WPF image reads from its own copy of the bytes, so the first stream is only used
			// to produce that array.
			imageMemory.StreamSource = new System.IO.MemoryStream(mem.ToArray());
			imageMemory.EndInit();

			// Only do this if we want transparent background
			return MakeTransparentBitmap(imageMemory, Color.FromArgb(192, 192, 192));
		}

		/// <summary>
		/// Enable masked transparent pixels (from the .NET System.Drawing.Bitmap object)
		/// </summary>  
		/// 
		/// <param name="sourceImage"></param>
		/// <param name="transparentColor"></param>  
		/// 
		/// <returns>Modified BitmapSource instance with the transparency added</returns>   
		static BitmapSource MakeTransparentBitmap(BitmapSource sourceImage, Color transparentColor)
		{
			// Forces Bgra32 so every pixel has its own alpha byte at offset 3, which the loop
			// below writes to.
			if (sourceImage.Format != System.Windows.Media.PixelFormats.Bgra32)
				sourceImage = new FormatConvertedBitmap(sourceImage, System.Windows.Media.PixelFormats.Bgra32, null, 0);

			var width = sourceImage.PixelWidth;
			var height = sourceImage.PixelHeight;
			// Bgra32 has 32 bits per pixel, so stride is width * 4 with no row padding; a 16x16
			// icon gives stride 64 and a 1024-byte buffer.
			var stride = width * sourceImage.Format.BitsPerPixel / 8;
			var pixels = new byte[height * stride];
			sourceImage.CopyPixels(pixels, stride, 0);

			// Change the alpha of the transparency color pixels in the pixels array
			byte tcB = transparentColor.B;
			byte tcG = transparentColor.G;
			byte tcR = transparentColor.R;

			// Set alpha channel to zero
			for (int i = 0; i < height * stride; i += (sourceImage.Format.BitsPerPixel / 8))
			{
				// Tests only the B, G and R bytes, so a pixel is cleared only on an exact match
				// with 192,192,192; near-grey pixels keep their alpha.
				if (pixels[i] == tcB && pixels[i + 1] == tcG && pixels[i + 2] == tcR)
					pixels[i + 3] = 0;
			}

			// Create a bitmap from the pixels data
			BitmapSource transparentBitmap = BitmapSource.Create(width, height, sourceImage.DpiX, sourceImage.DpiY, System.Windows.Media.PixelFormats.Bgra32, sourceImage.Palette, pixels, stride);

			return transparentBitmap;
		}

		/// <summary>
		/// Reads WSCURRENT and asks the host to switch to that same workspace again.
		/// </summary>
		public void RefreshCurrentWorkspace()
		{
			try
			{
				// Resave and activate the current workspace
				string sCurrentWorkspace = (String)Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("WSCURRENT");

				// Requires "WSCURRENT" command alias
				var bytesCommand = (new UnicodeEncoding()).GetBytes("(Command \"WSCURRENT\"  \"" + sCurrentWorkspace + "\")\0");
				// The expression only runs once the host is ready for it; this call returns before
				// the workspace is switched.
				ads_queueexpr(bytesCommand);
			}
			catch (System.Exception)
			{
			}
		}
	}
}
