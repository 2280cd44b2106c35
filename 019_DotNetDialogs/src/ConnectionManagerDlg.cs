/*
 * Shows a two-level tree of connection categories and joints read from ConnectionManagerDBReader,
 * previews the selected item with a scaled picture and text, and passes the chosen joint's
 * internal name to the host through m_KernelEvents. The constructor loads localized captions,
 * fills the image list, builds the tree, then restores the saved selection, splitter positions and
 * window bounds. Selecting a node updates the preview and enables or disables Use. A double-click
 * or Use resolves the command, saves the settings, closes the dialog and calls the host. WndProc
 * tells the host when the window is destroyed.
 */
using System;
using System.Drawing;
using System.Collections.Generic;
using System.Windows.Forms;

using System.Runtime.InteropServices;

using AstSTEELAUTOMATIONLib;

using DotNetRoots;

namespace DotNetDialogs
{
  public partial class ConnectionManagerDlg : Form
  {
		#region WindowsHookClasses
		[DllImport("kernel32.dll")]
		static extern IntPtr LoadLibraryEx(string lpFileName, IntPtr hFile, uint dwFlags);

		[DllImport("kernel32.dll")]
		static extern bool FreeLibrary(IntPtr hModule);

		#endregion WindowsHookClasses

		private const int LOAD_LIBRARY_AS_DATAFILE = 2;

		/// <summary>
		/// Internal name of the joint to run; an empty string means nothing was chosen, and the
		/// double-click and Use handlers test for that before calling the host.
		/// </summary>
		private string m_sCurrentCommand;

		public ConnectionManagerDlg()
    {
			InitializeComponent();
			m_sCurrentCommand = "";
			DSCODBCCOMLib.OdbcUtils sysvarGUILoader = new	DSCODBCCOMLib.OdbcUtilsClass(); 
			// Captions come from GetGUIString keyed by CN_STRING values and replace the designer
			// texts.
			this.Text = sysvarGUILoader.GetGUIString((int) CN_STRING.CN_CONNECTION_MANAGER);
			this.buttonUse.Text = sysvarGUILoader.GetGUIString((int) CN_STRING.CN_USE);
			this.buttonCancel.Text = sysvarGUILoader.GetGUIString((int) CN_STRING.CN_CANCEL);
			this.buttonHelp.Text = sysvarGUILoader.GetGUIString((int) CN_STRING.CN_HELP);
			// Images are added before the tree is built because FillTreeView hands out image
			// indices counting from 1, which line up only once the list holds the designer's image
			// at index 0 followed by one image per category and then per joint, in the same
			// enumeration order.
			UpdateTreeItemsImages();
			FillTreeView();
			// Runs last because SelectNode searches the nodes that FillTreeView has just created.
			RestoreUserSettings();

    }

		public String JointCommand
		{
			get {return m_sCurrentCommand;}
			set {m_sCurrentCommand = value;}
		}

		private void SaveUserSettings()
		{
			Properties.Settings.Default.ConnManagerSplitter1Dist = this.splitContainer.SplitterDistance;
			Properties.Settings.Default.ConnManagerSplitter2Dist = this.splitContainer1.SplitterDistance;
			Properties.Settings.Default.ConnManagerSelectedNodeFullPath = this.treeView.SelectedNode.FullPath;

			// Size and location are stored only for a normal window, so closing while maximized
			// keeps the last normal bounds rather than the screen-sized ones.
			if(this.WindowState == FormWindowState.Maximized)
			{
				Properties.Settings.Default.ConnManagerDlgIsMaximized = true;
			}
			else
			{	Properties.Settings.Default.ConnManagerDlgIsMaximized = false;
				Properties.Settings.Default.ConnManagerDlgDimension= base.Size;
				Properties.Settings.Default.ConnManagerDlgLocation= base.DesktopLocation;
			}
			Properties.Settings.Default.Save();	// Save the settings
		}

		private void RestoreUserSettings()
		{
			// The stored value is a TreeNode.FullPath, which is the node texts joined by the
			// tree's PathSeparator.
			SelectNode(Properties.Settings.Default.ConnManagerSelectedNodeFullPath);
			if(Properties.Settings.Default.ConnManagerDlgIsMaximized)
			{
				this.WindowState = FormWindowState.Maximized;
			}
			else
			{
				base.Size = Properties.Settings.Default.ConnManagerDlgDimension;
				base.DesktopLocation = Properties.Settings.Default.ConnManagerDlgLocation;
			}
			// SplitterDistance throws if the stored value does not fit the current panel sizes;
			// such a value is skipped and the designer distance is kept.
			try { this.splitContainer.SplitterDistance = Properties.Settings.Default.ConnManagerSplitter1Dist; }
			catch(ArgumentException) {}
			try { this.splitContainer1.SplitterDistance = Properties.Settings.Default.ConnManagerSplitter2Dist; }
			catch(ArgumentException) {}
		}

		// Double Clicked node
    private void treeView_DoubleClick(object sender, EventArgs e)
    {
			// For the root node the command field is left as it was; for any other node it is
			// reset and then set only when a joint in the parent's category has this node's Name
			// as its internal name.
			RunJointCommand(this.treeView.SelectedNode);
			if(m_sCurrentCommand != "")
			{
				// Settings are saved before Close, while the tree and splitters still hold the
				// values to store.
				SaveUserSettings();
				this.Close();
				// Call Ast Command
				m_KernelEvents.CallASCommand(m_sCurrentCommand);
			}
    }
		
		// after the selection was changed
    private void treeView_AfterSelect(System.Object sender, System.Windows.Forms.TreeViewEventArgs e)
		{     
			// Level 0 is the root, level 1 a category and level 2 a joint; only a joint can be
			// used.
			if(this.treeView.SelectedNode.Level == 2)
			{
				buttonUse.Enabled = true;
			}
			else
			{
				buttonUse.Enabled = false;
			}
			UpdateJointDescription(this.treeView.SelectedNode);
		}

		private void buttonUse_Click(object sender, EventArgs e)
    {
      // Only a joint node resolves to a command; at any other level the dialog stays open.
      if(treeView.SelectedNode.Level == 2)
			{
				RunJointCommand(this.treeView.SelectedNode);
				if(m_sCurrentCommand != "")
				{
					SaveUserSettings();
					this.Close();
					// Call Ast Command
					m_KernelEvents.CallASCommand(m_sCurrentCommand);
				}
			}
		}

		private void buttonHelp_Click(object sender, EventArgs e)
		{
			AstHelp.showHelp(this, DotNetDialogs.Properties.Settings.Default.ConnectionManagerCommand);    
		}

		// press F1 or click the help button
		private void ConnectionManagerDlg_HelpRequested(object sender, HelpEventArgs hlpevent)
		{
			AstHelp.showHelp(this, DotNetDialogs.Properties.Settings.Default.ConnectionManagerCommand);
		}
		
		private void buttonCancel_Click(object sender, EventArgs e)
		{
			// Clearing the command keeps JointCommand empty after a cancel.
			m_sCurrentCommand = "";
			this.Close();
		}
		
    private void FillTreeView()
    {
      // This local hides the field of the same name; both refer to the same control.
      System.Windows.Forms.TreeView treeView = this.treeView;
			treeView.BeginUpdate();
      treeView.Nodes.Clear();
			treeView.ImageList = this.imageList;
      // The single root node uses image 0, the designer's icon; categories and joints hang below
      // it.
      treeView.Nodes.Add("[-]", "[-]", 0, 0);
			int iImMapIndex = 1;
			foreach (KeyValuePair<int, CategoryData> meKeyValuePair in ConnectionManagerDBReader.CategoryList)
				{
   				// A category node takes RunName as both its key and its text, so Find by name and
   				// FullPath by text both see the same string.
   				treeView.Nodes[0].Nodes.Add(meKeyValuePair.Value.RunName, meKeyValuePair.Value.RunName, iImMapIndex, iImMapIndex);
					iImMapIndex++;
				}
			
			foreach (KeyValuePair<string, JointData> meKeyValuePair in ConnectionManagerDBReader.JointList)
			{
				// The part before the first '#' of a joint key is parsed as the CategoryList key,
				// so "3#12" places the joint under the category with key 3.
				string[] cat__id =	meKeyValuePair.Key.Split('#');
				TreeNode[] catNode = treeView.Nodes[0].Nodes.Find(ConnectionManagerDBReader.CategoryList[int.Parse(cat__id[0])].RunName, false);
				
				if(catNode.Length > 0)
				{
				  int iIndex = catNode[0].Index;
					// A joint node's Name is its InternalName, which is later used to look up its
					// command and preview, while its text is RunName.
					treeView.Nodes[0].Nodes[iIndex].Nodes.Add(meKeyValuePair.Value.InternalName, meKeyValuePair.Value.RunName, iImMapIndex, iImMapIndex);
					iImMapIndex++;
				}
			}		
    
			this.treeView.Nodes[0].Expand();
			// Nothing is selected yet, so Use starts disabled.
			this.buttonUse.Enabled = false;
			treeView.EndUpdate();
    }
    
    private void SelectNode(string strFullPath)
    {
			if(String.IsNullOrEmpty(strFullPath))
			{
				return;
			}
			// With the default separator, "[-]\Cat\Joint" splits into the root, category and joint
			// texts; one part selects the root, two select a category, and three select a joint
			// inside that category.
			string[] pathToSelect = strFullPath.Split(new string[]{this.treeView.PathSeparator}, StringSplitOptions.RemoveEmptyEntries);
			if(pathToSelect.Length == 1)
			{
				this.treeView.SelectedNode = this.treeView.Nodes[0];
				this.treeView.Nodes[0].Expand();
				return;
			}
			if(pathToSelect.Length > 1)
			{
		  	// Category names equal their texts, so Find on the stored text locates the category.
		  	TreeNode[] catNode = this.treeView.Nodes[0].Nodes.Find(pathToSelect[1], false);
				if(catNode.Length > 0)
				{
					this.treeView.SelectedNode = catNode[0];
					if(pathToSelect.Length == 3)
					{
						foreach(TreeNode childNode in catNode[0].Nodes)
						{
							// Joints are matched by Text because FullPath holds texts, not the
							// InternalName kept in Name; if no joint matches, the category stays
							// selected.
							if(childNode.Text == pathToSelect[2])
							{
								this.treeView.SelectedNode = childNode;
								break;			
							}
						}
					}
				}
			}
		}
		private void RunJointCommand(TreeNode node)
		{
			if(node.Parent != null)
			{
				m_sCurrentCommand = "";
			foreach (KeyValuePair<string, JointData> meKeyValuePair in ConnectionManagerDBReader.JointList)
				{
					// The key prefix is the category's 1-based position, so a parent at Index 0
					// matches keys that start with "1".
					if(meKeyValuePair.Key.StartsWith((node.Parent.Index + 1).ToString()))
					{
						if(meKeyValuePair.Value.InternalName == node.Name)
						{
							// The command handed to the host is the joint's internal name itself.
							m_sCurrentCommand = (meKeyValuePair.Value.InternalName);
							break;
						}
					}
				}
			}
		}

		// Show the gif file and the text
		private void UpdateJointDescription(TreeNode node)
		{
			String strMenuString = "";
			// Levels above 1 are joints and show text and a picture, level 1 is a category and
			// shows a picture only, and the root or a null node shows StartPicture.
			if(node != null && node.Level > 1)
			{
				String strBitmapName;
				ConnectionManagerDBReader.ReadJointDisplayedData(node.Name, out strBitmapName, out strMenuString);
				this.richTextBox.Text = strMenuString;
				Bitmap objBitmap = (ResourceAssembly.getBimapFromResourcesDLL(strBitmapName));
				if(objBitmap != null)
				{
				// The smaller of the two ratios fits the whole bitmap in the box: a 200x100 box
				// and a 400x100 bitmap give 0.5 and 1.0, so the factor is 0.5 and the image
				// becomes 200x50.
				double factor = Math.Abs(Math.Min((double)this.pictureBox.Height / (double)objBitmap.Height, (double)this.pictureBox.Width / (double)objBitmap.Width));
				this.pictureBox.Image = ScalePicture(objBitmap, (float)factor, (float)factor);
				// The bitmap's top-left pixel colour fills the margins left around the fitted
				// image.
				this.pictureBox.BackColor = Color.FromArgb(objBitmap.GetPixel(0, 0).ToArgb());
				}
				else
				{	this.pictureBox.Image = null;
					// DarkGray marks a missing bitmap.
					this.pictureBox.BackColor = Color.DarkGray;
				}
			}
			else if(node != null && node.Level > 0)
			{
				String strBitmapName;
				ConnectionManagerDBReader.ReadCategoryBitmap(node.Name, out strBitmapName);
				Bitmap objBitmap = (ResourceAssembly.getBimapFromResourcesDLL(strBitmapName));
				if(objBitmap != null)
				{
				double factor = Math.Abs(Math.Min((double)this.pictureBox.Height / (double)objBitmap.Height, (double)this.pictureBox.Width / (double)objBitmap.Width));
				this.pictureBox.Image = ScalePicture(objBitmap, (float)factor, (float)factor);
				this.pictureBox.BackColor = Color.FromArgb(objBitmap.GetPixel(0, 0).ToArgb());
				}
				else
				{	this.pictureBox.Image = null;
					this.pictureBox.BackColor = Color.DarkGray;
				}
				this.richTextBox.Text = "";
			}
			else
			{
				this.richTextBox.Text = "";
				this.pictureBox.Image = null;
				// The root and an empty selection share this start picture, which is loaded by
				// name the same way as the others.
				Bitmap objBitmap = (ResourceAssembly.getBimapFromResourcesDLL("StartPicture"));
				if(objBitmap != null)
				{
				double factor = Math.Abs(Math.Min((double)this.pictureBox.Height / (double)objBitmap.Height, (double)this.pictureBox.Width / (double)objBitmap.Width));
				this.pictureBox.Image = ScalePicture(objBitmap, (float)factor, (float)factor);
				this.pictureBox.BackColor = Color.FromArgb(objBitmap.GetPixel(0, 0).ToArgb());
				}
				else
				{	this.pictureBox.Image = null;
					this.pictureBox.BackColor = Color.DarkGray;
				}
			}
		}
    
		/// <summary>
		/// Returns a new bitmap of the scaled size; the source bitmap is left as it is.
		/// </summary>
		public static Bitmap ScalePicture(Bitmap Bitmap, float ScaleFactorX, float ScaleFactorY)
    {
    // calculate new dimensions
    int NewWidth = (int)Math.Max(Bitmap.Width * ScaleFactorX, 1);
    // Math.Max keeps each side at least 1 pixel, so a 100-pixel side scaled by 0.005 gives 0.5 and
    // becomes 1; the int cast truncates, so 151 scaled by 0.5 gives 75.
    int NewHeight = (int)Math.Max(Bitmap.Height * ScaleFactorY, 1);
    Bitmap res = new Bitmap(NewWidth, NewHeight);
    using (Graphics g = Graphics.FromImage(res))
    {
      g.SmoothingMode  = System.Drawing.Drawing2D.SmoothingMode.HighQuality;
      g.PixelOffsetMode = System.Drawing.Drawing2D.PixelOffsetMode.HighQuality;
      g.CompositingQuality =  System.Drawing.Drawing2D.CompositingQuality.HighQuality;
      // High-quality modes with bicubic interpolation keep the rescaled preview smooth.
      g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic;
      g.DrawImage(Bitmap, new Rectangle(0, 0, NewWidth, NewHeight), new Rectangle(0, 0, Bitmap.Width, Bitmap.Height), GraphicsUnit.Pixel);
    }
    // The metadata of the source is copied onto the scaled image.
    // Mono's libgdiplus sets no metadata on a bitmap made in memory; there the copy is skipped.
    foreach (System.Drawing.Imaging.PropertyItem Prop in Bitmap.PropertyItems)
      try { res.SetPropertyItem(Prop); } catch (NotSupportedException) { }
    return (res);
  	}
		private void UpdateTreeItemsImages()
		{
			try
			{
	  		// A blank 16x15 image stands in for any bitmap whose load or add throws, so the list
	  		// still holds one image per category and joint and the indices from FillTreeView stay
	  		// in step.
	  		Bitmap emptyBmp = new Bitmap(16, 15);
				foreach (KeyValuePair<int, CategoryData> meKeyValuePair in ConnectionManagerDBReader.CategoryList)
				{	
					try
					{
						imageList.Images.Add(ResourceAssembly.getBimapFromResourcesDLL(meKeyValuePair.Value.ToolbarBitmap));
					}
					catch(Exception)
					{
						imageList.Images.Add(emptyBmp);
					}
				}
				
				foreach (KeyValuePair<string, JointData> meKeyValuePair in ConnectionManagerDBReader.JointList)
				{		
					try
					{
						imageList.Images.Add(ResourceAssembly.getBimapFromResourcesDLL(meKeyValuePair.Value.ToolbarBitmap));
					}
					catch(Exception)
					{
						imageList.Images.Add(emptyBmp);
					}
				}
				//colorFrom  192, 192, 192
				imageList.TransparentColor = Color.FromArgb(192, 192, 192);
			}
	  	catch(Exception)
			{}
	}

		private void pictureBox_SizeChanged(object sender, EventArgs e)
		{
			// Scaling depends on the box size, so the preview is rebuilt on every resize; a null
			// selection shows the start picture.
			this.UpdateJointDescription(this.treeView.SelectedNode);
		}
		#region Installing the Hook Procedure

// this method is used to capture windows messages
// we need this to detect the <destroy AST command dialog> message
protected override void WndProc(ref Message m)
{
	// WM_DESTROY comes once as the window goes, so it tells the host that the dialog is gone on
	// every close path (Mono sends no WM_NCDESTROY).
	if(m.Msg == 0x0002) // WM_DESTROY
	{
		// Tells the host the dialog is gone; m_KernelEvents is set through KernelEvents after the
		// form has been created.
		m_KernelEvents.DestroyAstorCommandDialog();
	}
  base .WndProc(ref m);

}
#endregion Installing the Hook Procedure


/// <summary>
/// The Connection Manager object
/// </summary>
public AstDotNetExchangeUtilities KernelEvents
{
	// Set by DotNetDialogsStart.SetKernelEvents and used both to run the chosen command and to
	// report the window's destruction.
	get{return m_KernelEvents;}
	set{m_KernelEvents = value;}
}

private AstDotNetExchangeUtilities m_KernelEvents;
  }
}
