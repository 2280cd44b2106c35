/*
 * Runs a dialog for browsing and editing connection configuration profiles and categories, held in
 * three datasets: index 0 for the rules database, 1 for the user database and 2 for the project
 * database. MainForm_Load loads each database through one shared set of table adapters.
 * FillTreeView then mirrors profiles, categories and, in the second view, configurations as tree
 * nodes whose Tag holds a row key or a dataset index. Selecting a node shows either a list of its
 * children or an editor panel. Rename, new, copy, delete, import and export change a dataset and
 * the tree together, then call setChanged. Apply or OK writes the datasets back through
 * updateData, and Use hands the selected key to the host.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Odbc;
using System.Reflection;
using System.IO;
using System.Windows.Forms;
using AutoConnectionConfig.dsAdvanceTableAdapters;
using DSCROOTSCOMLib;

namespace AutoConnectionConfig
{
    /// <summary> Main form for adding and editing configuration profiles and categories </summary> 
   public partial class MainForm : Form
   {
      /// <summary>
      /// Editor panel for a category, shown in the right-hand pane when the first view is active
      /// and a category node is selected.
      /// </summary>
      private Category                ctrlCategory;
      /// <summary>
      /// Editor panel for joint default settings, shown in the right-hand pane for every level
      /// below the database groups while the second view is active.
      /// </summary>
      private JointsDefaultSettings   ctrlJointsDefaultSettings;
      /// <summary>
      /// Path of the drawing, set by the host. DbTools.getProjectDatabasePath derives the project
      /// database from it, and both the project node and the project copy target depend on it.
      /// </summary>
      private string                  m_strDwgFullPathName;
            
      /// <summary>
      /// Result reported to the host. Use, OK and Cancel each overwrite it, so the last of these
      /// actions decides the value.
      /// </summary>
      private ExitStatus m_ExitStatus;
      /// <summary>
      /// One dataset per database, indexed 0 rules, 1 user, 2 project, matching
      /// getIndexFromDateSource. Tree group nodes store these indexes in their Tag.
      /// </summary>
      private dsAdvance[] dsAdvanceArray;
      /// <summary>
      /// Host callback object used by OnUse. It must be assigned through KernelEvents before any
      /// Use action runs, because OnUse calls it directly.
      /// </summary>
      private AstSTEELAUTOMATIONLib.AstDotNetExchangeUtilities m_KernelEvents;

      /// <summary>
      /// Set when the rules database cannot be validated or filled. While it is set, FillTreeView
      /// builds nothing.
      /// </summary>
      private bool m_bAstorRulesDatabaseCriticalError;
      private bool m_bAstorAddinDatabaseCriticalError;
      private bool m_bAstorProjectDatabaseCriticalError;

      /// <summary>
      /// Localized captions for the three database group nodes. Each also serves as the node's
      /// Name, which SelectNode searches by.
      /// </summary>
      private string strNodeAdvanceText;
      private string strNodeUserText;
      private string strNodeProjectText;

      /// <summary>
      /// Localized column headers for FillListView. The profile and category headers title the key
      /// column that appears in two-column mode.
      /// </summary>
      private string strListViewHeaderText;
      private string strListViewHeaderCategoryText;
      private string strListViewHeaderProfileText;

      private string strRenameCategoryText;

      /// <summary>
      /// Localized dialog titles for the new and copy actions.
      /// </summary>
      private string strActionNewProfile;
      private string strActionNewCategory;
      private string strActionCopyProfile;
      private string strActionCopyCategory;

      /// <summary>
      /// Localized file filter shared by the import and export dialogs. If the dialog rejects it, a
      /// fixed filter is used instead.
      /// </summary>
      private string strExportFilter;

        /// <summary> Default constructor </summary> 
      public MainForm()
      {
         // Must run first, because every later statement and Localize use controls created by the
         // designer code.
         InitializeComponent();

         // Uses the icon associated with the running executable file as the window icon.
         Icon       = System.Drawing.Icon.ExtractAssociatedIcon(Assembly.GetExecutingAssembly().Location);
            // category settings dialog
         ctrlCategory                     = new Category();
         // Both editor panels share Panel2 with listView1 and are docked to fill it.
         // treeView1_AfterSelect hides all three and then shows one, so only one is visible at a
         // time.
         ctrlCategory.Parent              = splitContainer1.Panel2;
         ctrlCategory.Dock                = DockStyle.Fill;
            // connection edges settings dialog
         ctrlJointsDefaultSettings                 = new JointsDefaultSettings();
         ctrlJointsDefaultSettings.Parent          = splitContainer1.Panel2;
         ctrlJointsDefaultSettings.Dock            = DockStyle.Fill;

         
         // Creates one empty dataset for each database slot. Slots that are never filled stay
         // empty but non-null, so later code can index any of the three without a null check.
         dsAdvanceArray = new dsAdvance[3];
         for ( int idx = 0; idx < 3; idx++)
         {
            dsAdvanceArray[idx] = new dsAdvance();
            // Stores the data source kind for the slot, using the same 0/1/2 to rules/user/project
            // mapping as getDataSourceFromIndex.
            dsAdvanceArray[idx].m_dsn = getDataSourceFromIndex(idx);
         }


         // The flags start cleared. fillDataSetArray, fillData and createProjectDatabase set them
         // when loading or creating a database fails.
         m_bAstorRulesDatabaseCriticalError = false;
         m_bAstorAddinDatabaseCriticalError = false;
         m_bAstorProjectDatabaseCriticalError = false;
         // Runs last so the localized strings overwrite the resource texts applied by
         // InitializeComponent.
         Localize();
      }

        /// <summary> GUI Localization </summary>
      private void Localize()
      {
         // Each caption comes from dbReaderUtility.get_GUIPRP by a numeric string id. The ids are
         // used as given.
         Text                 = dbReaderUtility.get_GUIPRP(35100);
         btnUse.Text          = dbReaderUtility.get_GUIPRP(35101);
         btnOK.Text           = dbReaderUtility.get_GUIPRP(35102);
         btnCancel.Text       = dbReaderUtility.get_GUIPRP(35103);
         btnApply.Text        = dbReaderUtility.get_GUIPRP(35104);

         // One string is reused for the toolbar button, the context menu item and both tooltips,
         // so the two ways of reaching each action always read the same.
         String sHelpText = dbReaderUtility.get_GUIPRP(35105);
         propertiesStripButton.Text          = sHelpText;
         propertiesMenuItem.Text             = sHelpText;
         propertiesStripButton.ToolTipText   = sHelpText;
         propertiesMenuItem.ToolTipText      = sHelpText;

         // The Use entries reuse the same id as btnUse, so all Use controls share one caption.
         sHelpText = dbReaderUtility.get_GUIPRP(35101);
         useStripButton.Text                 = sHelpText;
         useMenuItem.Text                    = sHelpText;
         useStripButton.ToolTipText          = sHelpText;
         useMenuItem.ToolTipText             = sHelpText;

         sHelpText = dbReaderUtility.get_GUIPRP(35106);
         copyStripButton.Text                = sHelpText;
         copyMenuItem.Text                   = sHelpText;
         copyStripButton.ToolTipText         = sHelpText;
         copyMenuItem.ToolTipText            = sHelpText;

         sHelpText = dbReaderUtility.get_GUIPRP(35107);
         deleteStripButton.Text              = sHelpText;
         deleteMenuItem.Text                 = sHelpText;
         deleteStripButton.ToolTipText       = sHelpText;
         deleteMenuItem.ToolTipText          = sHelpText;

         sHelpText = dbReaderUtility.get_GUIPRP(35108);
         importStripButton.Text              = sHelpText;
         importMenuItem.Text                 = sHelpText;
         importStripButton.ToolTipText       = sHelpText;
         importMenuItem.ToolTipText          = sHelpText;

         sHelpText = dbReaderUtility.get_GUIPRP(35109);
         exportStripButton.Text              = sHelpText;
         exportMenuItem.Text                 = sHelpText;
         exportStripButton.ToolTipText       = sHelpText;
         exportMenuItem.ToolTipText          = sHelpText;

         sHelpText = dbReaderUtility.get_GUIPRP(35110);
         helpStripButton.Text                = sHelpText;
         helpMenuItem.Text                   = sHelpText;
         helpStripButton.ToolTipText         = sHelpText;
         helpMenuItem.ToolTipText            = sHelpText;

         // The two view toggle buttons show images only, so their text reaches the user mainly as
         // a tooltip.
         sHelpText = dbReaderUtility.get_GUIPRP(35137);
         toolStripButton1.Text               = sHelpText;
         toolStripButton1.ToolTipText        = sHelpText;

         sHelpText = dbReaderUtility.get_GUIPRP(35138);
         toolStripButton2.Text               = sHelpText;
         toolStripButton2.ToolTipText        = sHelpText;

         // These strings are stored for later use by FillTreeView, FillListView, the rename dialog
         // and the new and copy dialogs.
         strNodeAdvanceText                  = dbReaderUtility.get_GUIPRP(35111);
         strNodeUserText                     = dbReaderUtility.get_GUIPRP(35112);
         strNodeProjectText                  = dbReaderUtility.get_GUIPRP(35113);

         strListViewHeaderText               = dbReaderUtility.get_GUIPRP(35114);
         strListViewHeaderCategoryText       = dbReaderUtility.get_GUIPRP(35115);
         strListViewHeaderProfileText        = dbReaderUtility.get_GUIPRP(35116);

         strRenameCategoryText               = dbReaderUtility.get_GUIPRP(35117);

         strActionNewProfile                 = dbReaderUtility.get_GUIPRP(35118);
         strActionNewCategory                = dbReaderUtility.get_GUIPRP(35119);
         strActionCopyProfile                = dbReaderUtility.get_GUIPRP(35120);
         strActionCopyCategory               = dbReaderUtility.get_GUIPRP(35121);

         strExportFilter                     = dbReaderUtility.get_GUIPRP(35122);
      }

      // *** Automatic windows form properties ***
      public AstSTEELAUTOMATIONLib.AstDotNetExchangeUtilities KernelEvents
      {
         // Host callback for Use. Assign it before the form is shown.
         set { m_KernelEvents = value; }
         get { return m_KernelEvents; }
      }

      /// <summary>
      /// Set before the form loads, because fillDataSetArray and FillTreeView call
      /// isValidProjectDSN and getProjectDatabasePath with it during MainForm_Load.
      /// </summary>
      public string DwgFullPathName
      {
         set { m_strDwgFullPathName = value; }
         get { return m_strDwgFullPathName; }
      }

      /// <summary>
      /// Read by the host after the dialog closes to tell Use, OK and Cancel apart.
      /// </summary>
      public ExitStatus ExitStatus
      {
         set { m_ExitStatus = value; }
         get { return m_ExitStatus; }
      }
      // *****************************************

        /// <summary> Actions on form show </summary>
      private void MainForm_Load(object sender, EventArgs e)
      {
         // Loading and tree building can take a while, so the wait cursor stays on until the saved
         // selection is restored.
         Cursor.Current = Cursors.WaitCursor;
         // Must run before FillTreeView, which reads the datasets and the critical error flags
         // that this call sets.
         fillDataSetArray();
            // current type of demonstration is stored in user settings (App.config.user)
         if ( AppSettings.Default.CurrentView != toolStripButton1.Checked )
         {
            // Syncs the toggle pair with the stored view before the tree is built, because
            // FillTreeView reads toolStripButton2.Checked to decide whether to add configuration
            // nodes.
            toolStripButton1.Checked   = AppSettings.Default.CurrentView;
            toolStripButton2.Checked   = !toolStripButton1.Checked;
         }
         // Builds the tree before RestoreUserSettings so SelectNode can find the saved path.
         // Selecting that node raises AfterSelect, which fills the right-hand pane.
         FillTreeView();
            // tree position, window size and splitter position are also stored in user settings
         RestoreUserSettings();
         Cursor.Current = Cursors.Default;
      }

        /// <summary> Building and filling nodes in treeView </summary>
      private void FillTreeView()
      {
         // Without a loaded rules database nothing is built, and the tree keeps whatever nodes it
         // already had.
         if (m_bAstorRulesDatabaseCriticalError)
         {
            return;
         }
         // Suspends painting while the whole tree is rebuilt. It is paired with EndUpdate at the
         // end of this method.
         treeView1.BeginUpdate();
         // Mono keeps a removed node as the selection; the callers expect none after the rebuild.
         treeView1.SelectedNode = null;
         treeView1.Nodes.Clear();
         // A single root node keyed "[-]" at level 0. Every database group hangs under it, so
         // groups are level 1, profiles level 2, categories level 3 and configurations level 4.
         treeView1.Nodes.Add("[-]", "[-]", 0, 0);
         // Advance default profiles
         // *************************
         TreeNode categoryParent = new TreeNode(strNodeAdvanceText);
         // Group node for the rules database. Its Tag is the dataset index, which
         // getCurrentDatabaseArrIdx reads for every node beneath it.
         categoryParent.Name                 =  strNodeAdvanceText;
         categoryParent.ImageIndex           = 1;
         categoryParent.SelectedImageIndex   = 1;
         // getIndexFromDateSource gives 0 here. The user group gets 1 and the project group gets
         // 2.
         categoryParent.Tag                  = getIndexFromDateSource(eDSN.kRulesDatabase);
         // The dataset slot is created in the constructor, so these checks only matter if a slot
         // or table is replaced.
         if (dsAdvanceArray[(int)getIndexFromDateSource(eDSN.kRulesDatabase)] != null && dsAdvanceArray[(int)getIndexFromDateSource(eDSN.kRulesDatabase)].AutoConnectionProfiles != null)
         {
            foreach (dsAdvance.AutoConnectionProfilesRow autoConnectionProfilesRow in dsAdvanceArray[(int)getIndexFromDateSource(eDSN.kRulesDatabase)].AutoConnectionProfiles.Rows)
            {
               // Rows marked Deleted stay in the table until the next successful update, and
               // reading their columns throws. Skipping them keeps deleted items out of the tree.
               if (autoConnectionProfilesRow.RowState != DataRowState.Deleted)
               {
                  // The node text and Name are both the RunName, so SelectNode can find the node
                  // by its text. Its Tag holds the profile key.
                  TreeNode profilesNode = new TreeNode(autoConnectionProfilesRow.RunName);
                  profilesNode.Name                  = profilesNode.Text;
                  profilesNode.ImageIndex            = 2;
                  profilesNode.SelectedImageIndex    = 2;
                  // Handlers cast this Tag to int and use it with FindByKey and DeepCopy on the
                  // group's dataset.
                  profilesNode.Tag                   = autoConnectionProfilesRow.Key;
                  if (dsAdvanceArray[(int)getIndexFromDateSource(eDSN.kRulesDatabase)].AutoConnectionCategories != null)
                  {
                     foreach (dsAdvance.AutoConnectionCategoriesRow autoConnectionCategoriesRow in dsAdvanceArray[(int)getIndexFromDateSource(eDSN.kRulesDatabase)].AutoConnectionCategories.Rows)
                     {
                        // Categories are matched to their profile through the category row's
                        // Profile column. A category whose Profile matches no live profile is
                        // never shown.
                        if (autoConnectionCategoriesRow.RowState != DataRowState.Deleted && autoConnectionCategoriesRow.Profile == autoConnectionProfilesRow.Key)
                        {
                           TreeNode categoryNode = new TreeNode(autoConnectionCategoriesRow.RunName);
                           categoryNode.Name                  = categoryNode.Text;
                           categoryNode.ImageIndex            = 3;
                           categoryNode.SelectedImageIndex    = 3;
                           categoryNode.Tag                   = autoConnectionCategoriesRow.Key;
                           // Configuration nodes are added only while the second view button is
                           // checked. The first view stops at categories.
                           if (toolStripButton2.Checked)
                           {
                              if (dsAdvanceArray[(int)getIndexFromDateSource(eDSN.kRulesDatabase)].AutoConnectionConfig != null)
                              {
                                 foreach (dsAdvance.AutoConnectionConfigRow autoConnectionConfigRow in dsAdvanceArray[(int)getIndexFromDateSource(eDSN.kRulesDatabase)].AutoConnectionConfig.Rows)
                                 {
                                    // A category can have several config rows with the same
                                    // RuleInternalName. The ContainsKey check on node Name keeps
                                    // one node per rule.
                                    if (autoConnectionConfigRow.RowState != DataRowState.Deleted && autoConnectionConfigRow.Category == autoConnectionCategoriesRow.Key && !categoryNode.Nodes.ContainsKey(autoConnectionConfigRow.RuleInternalName))      
                                    {
                                       // The text is the display name from getJointRunName, while
                                       // Name keeps the internal rule name. AfterSelect passes
                                       // that Name to the joint settings panel.
                                       TreeNode configurationNode = new TreeNode(dbReaderUtility.getJointRunName(autoConnectionConfigRow.RuleInternalName));
                                       configurationNode.Name                 = autoConnectionConfigRow.RuleInternalName;
                                       configurationNode.ImageIndex           = 4;
                                       configurationNode.SelectedImageIndex   = 4;
                                       // Configuration nodes carry their category's key, not a key
                                       // of their own, so casting Tag gives the category that the
                                       // panel edits.
                                       configurationNode.Tag                  = autoConnectionCategoriesRow.Key;
                                       categoryNode.Nodes.Add(configurationNode);
                                    }
                                 }
                              }
                           }
                           profilesNode.Nodes.Add(categoryNode);
                        }
                     }
                  }
                  categoryParent.Nodes.Add(profilesNode);
               }
            }
         }
         // The rules group is always added whenever the tree is built, even when it has no
         // profiles.
         treeView1.Nodes[0].Nodes.Add(categoryParent);
         // add user profiles
         // *************************
         TreeNode userCategoryParent = new TreeNode(strNodeUserText);
         userCategoryParent.Name                 = strNodeUserText;
         userCategoryParent.ImageIndex           = 0;
         userCategoryParent.SelectedImageIndex   = 0;
         // Built the same way as the rules group, but over dataset 1 and with image 0.
         userCategoryParent.Tag                  = getIndexFromDateSource(eDSN.kAddinDatabase);
         if (dsAdvanceArray[(int)getIndexFromDateSource(eDSN.kAddinDatabase)] != null && dsAdvanceArray[(int)getIndexFromDateSource(eDSN.kAddinDatabase)].AutoConnectionProfiles != null)
         {
            foreach (dsAdvance.AutoConnectionProfilesRow autoConnectionProfilesRow in dsAdvanceArray[(int)getIndexFromDateSource(eDSN.kAddinDatabase)].AutoConnectionProfiles.Rows)
            {
               if (autoConnectionProfilesRow.RowState != DataRowState.Deleted)
               {
                  TreeNode profilesNode = new TreeNode(autoConnectionProfilesRow.RunName);
                  profilesNode.Name                  = profilesNode.Text;
                  profilesNode.ImageIndex            = 2;
                  profilesNode.SelectedImageIndex    = 2;
                  profilesNode.Tag                   = autoConnectionProfilesRow.Key;
                  if (dsAdvanceArray[(int)getIndexFromDateSource(eDSN.kAddinDatabase)].AutoConnectionCategories != null)
                  {
                     foreach (dsAdvance.AutoConnectionCategoriesRow autoConnectionCategoriesRow in dsAdvanceArray[(int)getIndexFromDateSource(eDSN.kAddinDatabase)].AutoConnectionCategories.Rows)
                     {
                        if (autoConnectionCategoriesRow.RowState != DataRowState.Deleted && autoConnectionCategoriesRow.Profile == autoConnectionProfilesRow.Key)
                        {
                           TreeNode categoryNode = new TreeNode(autoConnectionCategoriesRow.RunName);
                           categoryNode.Name                  = categoryNode.Text;
                           categoryNode.ImageIndex            = 3;
                           categoryNode.SelectedImageIndex    = 3;
                           categoryNode.Tag                   = autoConnectionCategoriesRow.Key;
                           if (toolStripButton2.Checked)
                           {
                              if (dsAdvanceArray[(int)getIndexFromDateSource(eDSN.kAddinDatabase)].AutoConnectionConfig != null)
                              {
                                 foreach (dsAdvance.AutoConnectionConfigRow autoConnectionConfigRow in dsAdvanceArray[(int)getIndexFromDateSource(eDSN.kAddinDatabase)].AutoConnectionConfig.Rows)
                                 {
                                    if (autoConnectionConfigRow.RowState != DataRowState.Deleted && autoConnectionConfigRow.Category == autoConnectionCategoriesRow.Key && !categoryNode.Nodes.ContainsKey(autoConnectionConfigRow.RuleInternalName))      
                                    {
                                       TreeNode configurationNode = new TreeNode(dbReaderUtility.getJointRunName(autoConnectionConfigRow.RuleInternalName));
                                       configurationNode.Name                 = autoConnectionConfigRow.RuleInternalName;
                                       configurationNode.ImageIndex           = 4;
                                       configurationNode.SelectedImageIndex   = 4;
                                       configurationNode.Tag                  = autoConnectionCategoriesRow.Key;
                                       categoryNode.Nodes.Add(configurationNode);
                                    }
                                 }
                              }
                           }
                           profilesNode.Nodes.Add(categoryNode);
                        }
                     }
                  }
                  userCategoryParent.Nodes.Add(profilesNode);
               }
            }
         }
         // The user group is filled in any case but only attached when its database loaded without
         // a critical error. When it is left out, the project group moves up to the second
         // position under the root.
         if(!m_bAstorAddinDatabaseCriticalError)
            treeView1.Nodes[0].Nodes.Add(userCategoryParent);
         
         // add project profiles if exist
         if (!m_bAstorProjectDatabaseCriticalError && DbTools.getProjectDatabasePath(m_strDwgFullPathName) != null)
         {
            // Added only when the drawing has a project database path and no project error is
            // flagged. Its profiles come from dataset 2 with the same layout as the other groups.
            TreeNode projectCategoryParent = new TreeNode(strNodeProjectText);
            projectCategoryParent.Name                 = strNodeProjectText;
            projectCategoryParent.ImageIndex           = 0;
            projectCategoryParent.SelectedImageIndex   = 0;
            projectCategoryParent.Tag                  = getIndexFromDateSource(eDSN.kProjectDatabase);
            if (dsAdvanceArray[(int)getIndexFromDateSource(eDSN.kProjectDatabase)] != null && dsAdvanceArray[(int)getIndexFromDateSource(eDSN.kProjectDatabase)].AutoConnectionProfiles != null)
            {
               foreach (dsAdvance.AutoConnectionProfilesRow autoConnectionProfilesRow in dsAdvanceArray[(int)getIndexFromDateSource(eDSN.kProjectDatabase)].AutoConnectionProfiles.Rows)
               {
                  if (autoConnectionProfilesRow.RowState != DataRowState.Deleted)
                  {
                     TreeNode profilesNode = new TreeNode(autoConnectionProfilesRow.RunName);
                     profilesNode.Name                  = profilesNode.Text;
                     profilesNode.ImageIndex            = 2;
                     profilesNode.SelectedImageIndex    = 2;
                     profilesNode.Tag                   = autoConnectionProfilesRow.Key;
                     if (dsAdvanceArray[(int)getIndexFromDateSource(eDSN.kProjectDatabase)].AutoConnectionCategories != null)
                     {
                        foreach (dsAdvance.AutoConnectionCategoriesRow autoConnectionCategoriesRow in dsAdvanceArray[(int)getIndexFromDateSource(eDSN.kProjectDatabase)].AutoConnectionCategories.Rows)
                        {
                           if (autoConnectionCategoriesRow.RowState != DataRowState.Deleted && autoConnectionCategoriesRow.Profile == autoConnectionProfilesRow.Key)
                           {
                              TreeNode categoryNode = new TreeNode(autoConnectionCategoriesRow.RunName);
                              categoryNode.Name                  = categoryNode.Text;
                              categoryNode.ImageIndex            = 3;
                              categoryNode.SelectedImageIndex    = 3;
                              categoryNode.Tag                   = autoConnectionCategoriesRow.Key;
                              if (toolStripButton2.Checked)
                              {
                                 if (dsAdvanceArray[(int)getIndexFromDateSource(eDSN.kProjectDatabase)].AutoConnectionConfig != null)
                                 {
                                    foreach (dsAdvance.AutoConnectionConfigRow autoConnectionConfigRow in dsAdvanceArray[(int)getIndexFromDateSource(eDSN.kProjectDatabase)].AutoConnectionConfig.Rows)
                                    {
                                       if (autoConnectionConfigRow.RowState != DataRowState.Deleted && autoConnectionConfigRow.Category == autoConnectionCategoriesRow.Key && !categoryNode.Nodes.ContainsKey(autoConnectionConfigRow.RuleInternalName))      
                                       {
                                          TreeNode configurationNode = new TreeNode(dbReaderUtility.getJointRunName(autoConnectionConfigRow.RuleInternalName));
                                          configurationNode.Name                 = autoConnectionConfigRow.RuleInternalName;
                                          configurationNode.ImageIndex           = 4;
                                          configurationNode.SelectedImageIndex   = 4;
                                          configurationNode.Tag                  = autoConnectionCategoriesRow.Key;
                                          categoryNode.Nodes.Add(configurationNode);
                                       }
                                    }
                                 }
                              }
                              profilesNode.Nodes.Add(categoryNode);
                           }
                        }
                     }
                     projectCategoryParent.Nodes.Add(profilesNode);
                  }
               }
            }
            // Attached last, so when all three groups exist the root's children are in the same
            // order as the dataset indexes.
            treeView1.Nodes[0].Nodes.Add(projectCategoryParent);
         }
         // Resumes painting after the rebuild.
         treeView1.EndUpdate();
      }

        /// <summary> Fill list view and show objects on selected node in tree view </summary>
      private void treeView1_AfterSelect(object sender, TreeViewEventArgs e)
      {
         // Runs on every selection change, including ones made in code by deletes, SelectNode and
         // list double clicks.
         TreeNode selectedNode = treeView1.SelectedNode;
         // Refreshes which actions are allowed for the new selection before the pane changes.
         enableMenuItems();
         // All three right-hand views are hidden first, so the early returns below leave the pane
         // empty.
         ctrlCategory.Hide();
         ctrlJointsDefaultSettings.Hide();
         listView1.Hide();
         
         // The result is -1 for the root node, which has no database group above it.
         int iCurrentDBidx = getCurrentDatabaseArrIdx(selectedNode);
         // Casts the node depth straight to eTreeLevel, so the enum's values follow the tree
         // depth.
         eTreeLevel treeLevel = (eTreeLevel)selectedNode.Level;
         // First view: a category selection opens the category panel, and every other level lists
         // its children.
         if (toolStripButton1.Checked)
         {
            if (treeLevel == eTreeLevel.kCategory)
            {
               if (iCurrentDBidx == -1)
                  return;
               // The dataset is passed by ref from the array slot, along with the category key
               // held in the node's Tag.
               ctrlCategory.setData(ref dsAdvanceArray[iCurrentDBidx], (int)selectedNode.Tag);
               ctrlCategory.Show();
            }
            else
            {
               // The root and the group and profile levels show their child nodes as a list.
               FillListView(selectedNode);
               listView1.Show();
            }
         }
         else
         {
            // Second view: only the kGeneral level shows a list, and every other level opens the
            // joint settings panel.
            if (treeLevel == eTreeLevel.kGeneral)
            {
               FillListView(selectedNode);
               listView1.Show();
            }
            else
            {
               // Stops at the root so the index cast below is never used with -1.
               if (iCurrentDBidx == -1)
                  return;
               // At configuration level, the rule's internal name from node Name picks the
               // configuration within the category whose key is in Tag.
               if (treeLevel == eTreeLevel.kConfiguration)
                  ctrlJointsDefaultSettings.setData(ref dsAdvanceArray[iCurrentDBidx], (int)selectedNode.Tag, treeLevel,selectedNode.Name);
               else
                  ctrlJointsDefaultSettings.setData(ref dsAdvanceArray[iCurrentDBidx], (int)selectedNode.Tag, treeLevel);
               ctrlJointsDefaultSettings.Show();
            }
         }
      }

        /// <summary> Selecting Node in TreeView by DoubleClick on item in ListView </summary>
      private void listView1_DoubleClick(object sender, EventArgs e)
      {
         // Double clicking a list row selects the matching tree node, which raises AfterSelect and
         // replaces the list.
         ListView.SelectedListViewItemCollection selected = listView1.SelectedItems;
         if (selected.Count == 0)
            return;
         // Each item's Tag is set to its source TreeNode in FillListView. The type check guards
         // items with any other Tag.
         if (selected[0].Tag.GetType() == typeof(TreeNode))
            treeView1.SelectedNode = (TreeNode)selected[0].Tag;
         // Moves focus to the tree so keyboard navigation continues from the new selection.
         treeView1.Focus();
      }

        /// <summary> Filling ListView by the list develop from nodes in TreeView </summary>
      private void FillListView(TreeNode selectedNode)
      {
         // Rebuilds the list from scratch on every call. Clear removes both columns and items.
         listView1.BeginUpdate();
         listView1.Clear();

         ColumnHeader ch = new ColumnHeader();
         ch.Text = strListViewHeaderText;
         ch.TextAlign = HorizontalAlignment.Left;
         // The single name column starts at the control width minus 10, which leaves room for the
         // border and scroll bar.
         ch.Width = listView1.Width - 10;

         listView1.View = View.Details;
         listView1.LabelEdit = false;
         listView1.AllowColumnReorder = false;
         listView1.CheckBoxes = false;
         listView1.Alignment = ListViewAlignment.Left;
         listView1.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent);

         listView1.Columns.Add(ch);

         eTreeLevel treeLevel = (eTreeLevel)selectedNode.Level;

         // At the group and profile levels, a second column shows each child's key as found in its
         // node's Tag.
         if (treeLevel == eTreeLevel.kGeneral || treeLevel == eTreeLevel.kProfile)
         {
            // Both columns get half the reduced width. For example, a list 410 wide gives two
            // columns of 200.
            ch.Width = (listView1.Width - 10)/2;
            ColumnHeader ch2 = new ColumnHeader();
            if(treeLevel == eTreeLevel.kGeneral)
               ch2.Text = strListViewHeaderProfileText;
            else
               ch2.Text = strListViewHeaderCategoryText;

            ch2.TextAlign = HorizontalAlignment.Left;
            ch2.Width = ch.Width;
            listView1.Columns.Add(ch2);
         }

         // Lists only the selected node's direct children, in tree order.
         foreach (TreeNode subItem in selectedNode.Nodes)
         {
            ListViewItem item = null;
            string[] subitems;
            // With one column only the text is shown. With two, the child's Tag is turned into a
            // string for the key column.
            if (listView1.Columns.Count == 1)
               item = new ListViewItem(subItem.Text, subItem.ImageIndex);
            else
            {
               // Both group and profile children carry an int key in Tag, so ToString gives the
               // number shown in the second column.
               subitems = new string[] { subItem.Text, subItem.Tag.ToString() };
               item = new ListViewItem(subitems, subItem.ImageIndex);
            }

            if (item != null)
            {
               // Stores the TreeNode so listView1_DoubleClick can jump back to it.
               item.Tag = subItem;
               // Shades every second row: a child at index 0 gives (0+1)%2 = 1 and stays plain,
               // while index 1 gives 2%2 = 0 and turns beige.
               if (((selectedNode.Nodes.IndexOf(subItem) + 1) % 2) != 1)
                  item.BackColor = System.Drawing.Color.Beige;
               listView1.Items.Add(item);
            }
         }
         listView1.EndUpdate();
      }

        /// <summary> Show menu strip on right click on Node in treeView,
        /// change selected Node on the Node, where was right clicked </summary>
      private void treeView1_NodeMouseClick(object sender, TreeNodeMouseClickEventArgs e)
      {
         // Reacts only when the clicked node is already selected, so a right click on another node
         // does nothing until it has been left-clicked.
         if (!e.Node.IsSelected)
            return;
         // Opens the context menu at the click point within the tree.
         if (e.Button == MouseButtons.Right)
            treeMenuStrip.Show(treeView1, e.Location);
      }

        /// <summary> Actions for menu items </summary>
      private void treeMenuStrip_ItemClicked(object sender, ToolStripItemClickedEventArgs e)
      {
         // Hides the menu before dispatching, so dialogs opened by the handlers do not appear over
         // an open menu.
         treeMenuStrip.Hide();
         // Dispatches on the designer item Name to the same handlers as the toolbar buttons, so
         // both routes share the enabling done in enableMenuItems.
         switch (e.ClickedItem.Name)
         {
            case "propertiesMenuItem":
               propertiesStripButton_Click(sender, e);
               break;
            case "useMenuItem":
               OnUse(sender, e);
               break;
            case "newMenuItem":  
               newStripButton_Click(sender,e);
               break;
            case "copyMenuItem":  
               copyStripButton_Click(sender,e);
               break;
            case "deleteMenuItem":  
               deleteStripButton_Click(sender,e);
               break;
            case "importMenuItem":
               importStripButton_Click(sender, e);
               break;
            case "exportMenuItem":
               exportStripButton_Click(sender, e);
               break;
            case "helpMenuItem":  
               helpStripButton_Click(sender,e);
               break;
         }
      }

        /// <summary> Renaming the selected category or profile </summary>
      private void propertiesStripButton_Click(object sender, EventArgs e)
      {
         // Renames the selected profile or category in its own dataset. Other levels fall through
         // the switch unchanged.
         TreeNode selectedNode = treeView1.SelectedNode;
         if (selectedNode == null)
            return;
         eTreeLevel treeLevel = (eTreeLevel)selectedNode.Level;
         bool bChanged = false;
         int iCurrentDBidx = getCurrentDatabaseArrIdx(selectedNode);
         // The root has no dataset, so nothing can be renamed there.
         if (iCurrentDBidx == -1)
            return;
         switch (treeLevel)
         {
            case eTreeLevel.kProfile:
               dsAdvance.AutoConnectionProfilesDataTable tableProfile = dsAdvanceArray[iCurrentDBidx].AutoConnectionProfiles;
               if (tableProfile != null)
               {
                  // Collects key to name pairs of the live rows for the rename dialog. Keys come
                  // from FindByKey's primary key, so Add never meets a duplicate.
                  Dictionary<int, string> nameList = new Dictionary<int, string>();
                  foreach (dsAdvance.AutoConnectionProfilesRow row in tableProfile.Rows)
                  {
                     if (row.RowState != DataRowState.Deleted)
                        nameList.Add(row.Key, row.RunName);
                  }
                  // Passes the selected row's key so the dialog knows which entry is being
                  // renamed.
                  RenameProfile renameDlg = new RenameProfile(nameList,((int)(selectedNode.Tag)));
                  if (renameDlg.ShowDialog() == DialogResult.OK)
                  {
                     // Looks the row up again by key rather than relying on the dialog, and skips
                     // the update if the row is gone.
                     dsAdvance.AutoConnectionProfilesRow _row = tableProfile.FindByKey((int)(selectedNode.Tag));
                     if (_row != null)
                     {
                        _row.RunName = renameDlg.ProfileName;
                        // Updates the node text at once so no rebuild is needed. The node Name
                        // keeps its old value until the tree is rebuilt.
                        selectedNode.Text = renameDlg.ProfileName;
                        bChanged = true;
                     }
                  }
               }
               break;
            case eTreeLevel.kCategory:
               dsAdvance.AutoConnectionCategoriesDataTable tableCategory = dsAdvanceArray[iCurrentDBidx].AutoConnectionCategories;
               if (tableCategory != null)
               {
                  Dictionary<int, string> nameList = new Dictionary<int, string>();
                  foreach (dsAdvance.AutoConnectionCategoriesRow row in tableCategory.Rows)
                  {
                     if (row.RowState != DataRowState.Deleted)
                        nameList.Add(row.Key, row.RunName);
                  }
                  RenameProfile renameDlg = new RenameProfile(nameList, ((int)(selectedNode.Tag)));
                  // Reuses the profile rename dialog for categories, changing only its title.
                  renameDlg.Text = strRenameCategoryText;
                  if (renameDlg.ShowDialog() == DialogResult.OK)
                  {
                     dsAdvance.AutoConnectionCategoriesRow _row = tableCategory.FindByKey((int)(selectedNode.Tag));
                     if (_row != null)
                     {
                        _row.RunName = renameDlg.ProfileName;
                        selectedNode.Text = renameDlg.ProfileName;
                        bChanged = true;
                     }
                  }
               }
               break;
         }
         // Marks pending changes only after a rename went through, so a cancelled dialog leaves
         // Apply as it was.
         if (bChanged)
            setChanged();
      }

      /// <summary> Add new empty profile </summary>
      private void newStripButton_Click(object sender, EventArgs e)
      {
         // The owner key is stored in the owner column of each new profile row.
         String strOwnerKey = dbReaderUtility.ODBCOwnerKey;

         TreeNode selectedNode = treeView1.SelectedNode;
         if (selectedNode == null)
            return;
         int iCurrentDBidx = getCurrentDatabaseArrIdx(selectedNode);
         if (iCurrentDBidx == -1)
            return;

         eTreeLevel treeLevel = (eTreeLevel)selectedNode.Level;
         switch (treeLevel)
         {
            case eTreeLevel.kProfile:
               dsAdvance.AutoConnectionProfilesDataTable tableProfile = dsAdvanceArray[iCurrentDBidx].AutoConnectionProfiles;
               if (tableProfile != null)
               {
                  Dictionary<int, string> nameList = new Dictionary<int, string>();
                  foreach (dsAdvance.AutoConnectionProfilesRow row in tableProfile.Rows)
                  {
                     if (row.RowState != DataRowState.Deleted)
                        nameList.Add(row.Key, row.RunName);
                  }
                  // Passing -1 as the key means the dialog edits no existing entry.
                  RenameProfile renameDlg = new RenameProfile(nameList, -1);
                  renameDlg.Text = strActionNewProfile;
                  if (DialogResult.OK == renameDlg.ShowDialog())
                  {
                     int key = -1;
                     // DeepCopy-compatible key allocation is left to the table. The out value is
                     // used as the new primary key.
                     tableProfile.getNextAvailableKey(out key);
                     // Adds the row in Added state, so the next updateData inserts it.
                     tableProfile.AddAutoConnectionProfilesRow(key,renameDlg.ProfileName,strOwnerKey);
                     // Adds the tree node by hand instead of rebuilding, with the same Tag and
                     // image that FillTreeView would give it.
                     TreeNode profilesNode = selectedNode.Nodes.Add(renameDlg.ProfileName);
                     profilesNode.Tag                 = key;
                     profilesNode.ImageIndex          = 2;
                     profilesNode.SelectedImageIndex  = profilesNode.ImageIndex;
                     // Refreshes the list under the selected node so the new child appears in the
                     // right-hand pane.
                     FillListView(selectedNode);
                     setChanged();
                  }
               }
               break;
            case eTreeLevel.kCategory:
               dsAdvance.AutoConnectionCategoriesDataTable tableCategory = dsAdvanceArray[iCurrentDBidx].AutoConnectionCategories;
               if (tableCategory != null)
               {
                  Dictionary<int, string> nameList = new Dictionary<int, string>();
                  foreach (dsAdvance.AutoConnectionCategoriesRow row in tableCategory.Rows)
                  {
                     if (row.RowState != DataRowState.Deleted)
                        nameList.Add(row.Key, row.RunName);
                  }
                  RenameProfile renameDlg = new RenameProfile(nameList, -1);
                  renameDlg.Text = strActionNewCategory;
                  if (DialogResult.OK == renameDlg.ShowDialog())
                  {
                     int key = -1;
                     tableCategory.getNextAvailableKey(out key);
                     // The selected node's key becomes the new category's Profile value, which
                     // FillTreeView uses to place categories under profiles.
                     int idParent = (int)selectedNode.Tag;
                     // The new category row takes the new key, the entered name, 0 and the parent
                     // key, in the column order of AddAutoConnectionCategoriesRow.
                     tableCategory.AddAutoConnectionCategoriesRow(key, renameDlg.ProfileName, 0, idParent);
                     TreeNode categoryNode = selectedNode.Nodes.Add(renameDlg.ProfileName);
                     categoryNode.Tag                 = key;
                     categoryNode.ImageIndex          = 3;
                     categoryNode.SelectedImageIndex  = categoryNode.ImageIndex;
                     FillListView(selectedNode);
                     setChanged();
                  }
               }
               break;
         }
      }

      private void DeleteProfileAndUnusedDependencies(TreeNode curSel)
      {   
         // Profile nodes carry the profile key in Tag.
         int iProfileKeyToDelete = (int)(curSel.Tag);
         int currentdatabaseArrIdx = getCurrentDatabaseArrIdx(curSel);
         if (currentdatabaseArrIdx == -1)
            return;  
         dsAdvance currentdataSet = dsAdvanceArray[currentdatabaseArrIdx];

         dsAdvance.AutoConnectionProfilesRow profilerow = currentdataSet.AutoConnectionProfiles.FindByKey(iProfileKeyToDelete);
         if (profilerow == null)
            return;

         // DeepCopy gathers the rows that belong to a profile so that only dependencies no other
         // profile uses are removed.
         DeepCopy deepCopy = new DeepCopy(ref currentdataSet);

         // Loads the profile's dependent rows from this dataset into the helper.
         deepCopy.loadProfileDepends(iProfileKeyToDelete, ref currentdataSet);

         // Deletes the dependencies that no other entry still uses, before the profile row itself
         // goes.
         deepCopy.deleteProfileDependsNotUsedByOther(ref currentdataSet);

         // Marks the profile row Deleted. updateData later sends the delete, and FillTreeView
         // skips it meanwhile.
         profilerow.Delete();
      }

      private void DeleteCategoryAndUnusedDependencies(TreeNode curSel)
      {
         // Category nodes carry the category key in Tag.
         int iCatKeyToDelete = (int)(curSel.Tag);
         int currentdatabaseArrIdx = getCurrentDatabaseArrIdx(curSel);
         if (currentdatabaseArrIdx == -1)
            return;
         dsAdvance currentdataSet = dsAdvanceArray[currentdatabaseArrIdx];
         DeepCopy deepCopy = new DeepCopy(ref currentdataSet);

         // Loads the category's dependent rows, then deletes the ones that no other entry uses.
         deepCopy.loadCategDepends(iCatKeyToDelete, ref currentdataSet);
         deepCopy.deleteCategDependsNotUsedByOther(ref currentdataSet);

      }

      /// <summary>
      /// Copies a category and its dependent rows from the selected node's dataset into the
      /// destination dataset under a new name, then adds the new category to the destination group
      /// in the tree.
      /// </summary>
      private void DeepCopyCategory(TreeNode curSel, eDSN eDestination, string newCategoryName)
      {
         int iCatKeyToCopy  = (int)(curSel.Tag);
         int srcidx = getCurrentDatabaseArrIdx(curSel);
         if (srcidx == -1)
            return;

         // The destination index is used both as a dataset index and as a child position under the
         // tree root.
         int dstidx = getIndexFromDateSource(eDestination);

         dsAdvance srcdataSet   = dsAdvanceArray[srcidx];
         dsAdvance destdataSet  = dsAdvanceArray[dstidx];

         DeepCopy deepCopy = new DeepCopy(ref srcdataSet);
         // A nonzero return means the category was found and loaded. Otherwise nothing is written.
         int ret = deepCopy.loadCategDepends(iCatKeyToCopy, ref srcdataSet);

         if (ret != 0)
         {
            // Writes the loaded rows into the destination and returns the new category key. The
            // new row's Profile decides where the node goes.
            int iCatKeyNew = deepCopy.writeCategDepends(ref destdataSet, newCategoryName);

            dsAdvance.AutoConnectionCategoriesRow catrow = dsAdvanceArray[dstidx].AutoConnectionCategories.FindByKey(iCatKeyNew);
            bool bCatAdded = false;
            TreeNode profilesNode = null;
            // Looks for a profile node in the destination group whose key matches the new
            // category's Profile, and adds the category beneath it.
            foreach (TreeNode subItem in treeView1.Nodes[0].Nodes[dstidx].Nodes)
            {
               if ((int)(subItem.Tag) == catrow.Profile)
               {
                  profilesNode = subItem.Nodes.Add(catrow.RunName);
                  profilesNode.Tag = iCatKeyNew;
                  profilesNode.SelectedImageIndex = 3;
                  profilesNode.ImageIndex = 3;
                  bCatAdded = true;
                  break;
               }
            }

            // If no matching profile node exists yet, one is added for the destination's profile
            // row, with the category beneath it.
            if (!bCatAdded)
            {
               dsAdvance.AutoConnectionProfilesRow outprofilerow = dsAdvanceArray[dstidx].AutoConnectionProfiles.FindByKey(catrow.Profile);
               if (outprofilerow != null)
               {
                  TreeNode profilesNode2 = treeView1.Nodes[0].Nodes[dstidx].Nodes.Add(outprofilerow.RunName);
                  profilesNode2.SelectedImageIndex = 2;
                  profilesNode2.ImageIndex = 2;
                  profilesNode2.Tag = outprofilerow.Key;
                  profilesNode = profilesNode2.Nodes.Add(catrow.RunName);
                  profilesNode.Tag = iCatKeyNew;
                  profilesNode.SelectedImageIndex = 3;
                  profilesNode.ImageIndex = 3;
               }
            }
         }
      }
      /// <summary>
      /// Copies a profile with its categories and dependent rows into the destination dataset under
      /// a new name, then adds the profile and its categories to the destination group in the tree.
      /// </summary>
      private void DeepCopyProfile(TreeNode curSel, eDSN eDestination, string newProfileName)
      {
         int iProfKeyToCopy = (int)(curSel.Tag);
         int srcidx = getCurrentDatabaseArrIdx(curSel);
         if (srcidx == -1)
            return;
         
         int dstidx = getIndexFromDateSource(eDestination);

         dsAdvance srcdataSet = dsAdvanceArray[srcidx];
         dsAdvance destdataSet = dsAdvanceArray[dstidx];

         DeepCopy deepCopy = new DeepCopy(ref srcdataSet);
         int ret = deepCopy.loadProfileDepends(iProfKeyToCopy,ref srcdataSet);

         if (ret != 0)
         {
            // Returns the key of the new profile row written into the destination.
            int iProfKeyNew = deepCopy.writeProfileDepends(ref destdataSet, newProfileName);
            
            dsAdvance.AutoConnectionProfilesRow outprofilerow = dsAdvanceArray[dstidx].AutoConnectionProfiles.FindByKey(iProfKeyNew);
            // The new profile node goes under the destination group at the root position equal to
            // the destination index.
            TreeNode profilesNode = treeView1.Nodes[0].Nodes[dstidx].Nodes.Add(outprofilerow.RunName);
            profilesNode.Tag = outprofilerow.Key;
            profilesNode.SelectedImageIndex = 2;
            profilesNode.ImageIndex = 2;

            // Adds one child node for each live category in the destination that now points to the
            // new profile.
            foreach (dsAdvance.AutoConnectionCategoriesRow row in dsAdvanceArray[dstidx].AutoConnectionCategories)
            {
               if (row.RowState != DataRowState.Deleted && row.Profile == iProfKeyNew)
               {
                  TreeNode sub2 = profilesNode.Nodes.Add(row.RunName);
                  sub2.Tag                   = row.Key;
                  sub2.SelectedImageIndex    = 3;
                  sub2.ImageIndex            = 3;
               }
            }
         }
      }

      /// <summary> Copy profile or category </summary>
      private void copyStripButton_Click(object sender, EventArgs e)
      {
         // Copies the selected profile or category into the user or project database. The rules
         // database is not offered as a target.
         TreeNode selectedNode = treeView1.SelectedNode;
         if (selectedNode == null)
            return;
        
         eTreeLevel treeLevel = (eTreeLevel)selectedNode.Level;
         switch (treeLevel)
         {
            case eTreeLevel.kProfile:
               Dictionary<int, string> nameListAdd = new Dictionary<int, string>();
               // Names already used in the user database, passed to the copy dialog.
               dsAdvance.AutoConnectionProfilesDataTable tableProfileAdd = dsAdvanceArray[(int)getIndexFromDateSource(eDSN.kAddinDatabase)].AutoConnectionProfiles;
               if (tableProfileAdd != null)
               {
                  foreach (dsAdvance.AutoConnectionProfilesRow row in tableProfileAdd.Rows)
                  {
                     if (row.RowState != DataRowState.Deleted)
                        nameListAdd.Add(row.Key, row.RunName);
                  }
               }
               Dictionary<int, string> nameListProject = new Dictionary<int, string>();
               // Names already used in the project database. Slot 2 always exists, so this runs
               // even without a project.
               dsAdvance.AutoConnectionProfilesDataTable tableProfileProject = dsAdvanceArray[(int)getIndexFromDateSource(eDSN.kProjectDatabase)].AutoConnectionProfiles;
               if (tableProfileProject != null)
               {
                  foreach (dsAdvance.AutoConnectionProfilesRow row in tableProfileProject.Rows)
                  {
                     if (row.RowState != DataRowState.Deleted)
                        nameListProject.Add(row.Key, row.RunName);
                  }
               }
               // The selected node's text is given as the starting copy name.
               Copy copyDlgProfile = new Copy(nameListAdd, nameListProject, selectedNode.Text);
               copyDlgProfile.Text = strActionCopyProfile;
               // Without a project path for the drawing, the project target is turned off in the
               // dialog.
               if (DbTools.getProjectDatabasePath(m_strDwgFullPathName) == null)
                  copyDlgProfile.disableProjectCombo();
               if (DialogResult.OK == copyDlgProfile.ShowDialog())
               {
                  // A project target may not exist yet. If creating and loading it fails, the copy
                  // is abandoned.
                  if (copyDlgProfile.Destination == eDSN.kProjectDatabase)
                  if (!createProjectDatabase())
                     return;
                  Cursor.Current = Cursors.WaitCursor;
                  // The copy and the tree update happen before setChanged marks the datasets as
                  // pending.
                  DeepCopyProfile(selectedNode,copyDlgProfile.Destination ,copyDlgProfile.copyName);
                  setChanged();
                  Cursor.Current = Cursors.Default;
               }
               break;
            case eTreeLevel.kCategory:
               Dictionary<int, string> nameListAddCategory = new Dictionary<int, string>();
               dsAdvance.AutoConnectionCategoriesDataTable tableCategoryAdd = dsAdvanceArray[(int)getIndexFromDateSource(eDSN.kAddinDatabase)].AutoConnectionCategories;
               if (tableCategoryAdd != null)
               {
                  foreach (dsAdvance.AutoConnectionCategoriesRow row in tableCategoryAdd.Rows)
                  {
                     if (row.RowState != DataRowState.Deleted)
                        nameListAddCategory.Add(row.Key, row.RunName);
                  }
               }
               Dictionary<int, string> nameListProjectCategory = new Dictionary<int, string>();
               dsAdvance.AutoConnectionCategoriesDataTable tableCategoryProject = dsAdvanceArray[(int)getIndexFromDateSource(eDSN.kProjectDatabase)].AutoConnectionCategories;
               if (tableCategoryProject != null)
               {
                  foreach (dsAdvance.AutoConnectionCategoriesRow row in tableCategoryProject.Rows)
                  {
                     if (row.RowState != DataRowState.Deleted)
                        nameListProjectCategory.Add(row.Key, row.RunName);
                  }
               }
               // Same flow as the profile branch, using the category tables and DeepCopyCategory.
               Copy copyDlgCategory = new Copy(nameListAddCategory, nameListProjectCategory, selectedNode.Text);
               copyDlgCategory.Text = strActionCopyCategory;
               if (DbTools.getProjectDatabasePath(m_strDwgFullPathName) == null)
                  copyDlgCategory.disableProjectCombo();
               if (DialogResult.OK == copyDlgCategory.ShowDialog())
               {
                  if (copyDlgCategory.Destination == eDSN.kProjectDatabase)
                     if (!createProjectDatabase())
                        return;
                  Cursor.Current = Cursors.WaitCursor;
                  DeepCopyCategory(selectedNode,copyDlgCategory.Destination , copyDlgCategory.copyName);
                  Cursor.Current = Cursors.Default;
                  setChanged();
               }
               break;
         }
      }

      /// <summary> Deleting selected profiles or categories from dataset and treeView </summary>
      private void deleteStripButton_Click(object sender, EventArgs e)
      {
         // Deletes the selected profile or category with its dependencies that nothing else uses,
         // then selects the parent.
         TreeNode selectedNode = treeView1.SelectedNode;
         if (selectedNode == null)
            return;
         int iCurrentDBidx = getCurrentDatabaseArrIdx(selectedNode);
         if (iCurrentDBidx == -1)
            return;

         eTreeLevel treeLevel = (eTreeLevel)selectedNode.Level;
         switch (treeLevel)
         {
            case eTreeLevel.kProfile:

               Cursor.Current = Cursors.WaitCursor;

               // Changes the dataset before the node is removed, because the helper reads the
               // node's Tag and parent chain.
               DeleteProfileAndUnusedDependencies(selectedNode);

               TreeNode profileParent = selectedNode.Parent;
               // Selecting the parent after Remove raises AfterSelect, which rebuilds the pane for
               // the parent.
               selectedNode.Remove();
               treeView1.SelectedNode = profileParent;
               setChanged();
               Cursor.Current = Cursors.Default;
               break;
            case eTreeLevel.kCategory:

               Cursor.Current = Cursors.WaitCursor;

               DeleteCategoryAndUnusedDependencies(selectedNode);

               TreeNode categoryParent = selectedNode.Parent;
               selectedNode.Remove();
               treeView1.SelectedNode = categoryParent;
               setChanged();
               Cursor.Current = Cursors.Default;
               break;
         } 
      }

      private void importStripButton_Click(object sender, EventArgs e)
      {
         // Imports every profile of a chosen database file into the dataset of the selected group.
         OpenFileDialog openFileDialog1 = new OpenFileDialog();
         openFileDialog1.CheckFileExists = true;
         openFileDialog1.FileName = AppSettings.Default.ImportPath;
         bool bException = false;
         // Assigning a malformed filter string throws ArgumentException. The flag switches to a
         // fixed filter in that case.
         try
         {
            openFileDialog1.Filter = strExportFilter;
         }
         catch (System.ArgumentException)
         {
            bException = true;
         }
         // The fixed filter offers .mdb files only.
         if (bException)
            openFileDialog1.Filter = "Advance exports (*.mdb)|*.mdb";
         if (DialogResult.OK != openFileDialog1.ShowDialog())
            return;
         string m_ImportFile = openFileDialog1.FileName;
         // Remembers the chosen file as the starting point for the next import.
         AppSettings.Default.ImportPath = openFileDialog1.FileName;
         dsAdvance imporDataSet = new dsAdvance();
         string[] strImportMissingTables;
         // The connection string is the configured template followed by the file path. A file
         // missing required tables is rejected without any message.
         if (!dbReaderUtility.isValidDatabase(AppSettings.Default.ConnectionTemplate + m_ImportFile, out strImportMissingTables))
         {
            return;
         }
         // Loads the import file into a new dataset through the shared adapters, which this call
         // repoints to the import file.
         fillData(ref imporDataSet, AppSettings.Default.ConnectionTemplate + m_ImportFile);
         // The target is the dataset of the group that holds the current selection. At the root
         // the import stops.
         int iCurrentDBidx = getCurrentDatabaseArrIdx(treeView1.SelectedNode);
            // check project dsn or crete database new database if not exist
         if (iCurrentDBidx == -1) return;
         // Index 2 is the project slot. If its connection does not match the drawing's project
         // database, one is created and loaded first.
         if (iCurrentDBidx == 2 && !isValidProjectDSN())
         {
            if (!createProjectDatabase())
            {
               return;
            }
         }
         dsAdvance selectedDataSet = dsAdvanceArray[iCurrentDBidx];
         // The helper is built over the import dataset, which all load calls below read from.
         DeepCopy deepCopy = new DeepCopy(ref imporDataSet);
         int retCpy = 1;
            // Each profile is copied separately under its original RunName, with the dependencies
            // that go with it.
            foreach (dsAdvance.AutoConnectionProfilesRow profrow in imporDataSet.AutoConnectionProfiles)
            {
               retCpy = deepCopy.loadProfileDepends(profrow.Key, ref imporDataSet);
               if ( retCpy != 0)
               {
                  // Writes into the target dataset only; the database is not touched until Apply
                  // or OK.
                  deepCopy.writeProfileDepends(ref selectedDataSet, profrow.RunName);
               }
            }
         if (retCpy == 1)
         {
            setChanged();
            FillTreeView();
         }
      }

      private void exportStripButton_Click(object sender, EventArgs e)
      {
         // Exports the selected profile or category into a database file, which is created from a
         // template if it does not exist.
         SaveFileDialog saveFileDialog1 = new SaveFileDialog();
         saveFileDialog1.CheckFileExists = false;
         // An existing file is not overwritten but reused, and the export is added to what it
         // already contains.
         saveFileDialog1.OverwritePrompt = false;
         saveFileDialog1.FileName        = AppSettings.Default.ExportPath;
         bool bException = false;
         try
         {
            saveFileDialog1.Filter = strExportFilter;
         }
         catch (System.ArgumentException)
         {
            bException = true;
         }
         if (bException)
            saveFileDialog1.Filter = "Advance exports (*.mdb)|*.mdb";

         if (DialogResult.OK != saveFileDialog1.ShowDialog())
            return;
         string m_ExportFile = saveFileDialog1.FileName;
         AppSettings.Default.ExportPath = saveFileDialog1.FileName;
         // Returns false for a relative path or when the template cannot be copied, which ends the
         // export.
         if(createExportDb(m_ExportFile))
         {
            string[] strExportMissingTables;
            // Creates each table the file lacks, stopping at the first table that cannot be
            // created.
            if (!dbReaderUtility.isValidDatabase(AppSettings.Default.ConnectionTemplate + m_ExportFile, out strExportMissingTables))
            {
               foreach (string tableName in strExportMissingTables)
               {
                  if (!DbTools.createTable(AppSettings.Default.ConnectionTemplate + m_ExportFile,tableName))
                     return;
               }
            }
            int iCurrentDBidx = getCurrentDatabaseArrIdx(treeView1.SelectedNode);
            if (iCurrentDBidx == -1) return;
            dsAdvance selectedDataSet = dsAdvanceArray[iCurrentDBidx];

            dsAdvance exportDataSet = new dsAdvance();
            DeepCopy deepCopy = new DeepCopy(ref selectedDataSet);
            // Loads the file's current contents first, so the written rows are added beside
            // existing ones.
            if (!fillData(ref exportDataSet, AppSettings.Default.ConnectionTemplate + m_ExportFile))
               return;
            // Only profile and category selections export anything. Other levels fall through.
            eTreeLevel exportLevel = (eTreeLevel)treeView1.SelectedNode.Level;
            switch (exportLevel)
            {
               case eTreeLevel.kProfile:
                  int iKey = (int)treeView1.SelectedNode.Tag;
                  int retCpy = deepCopy.loadProfileDepends(iKey, ref selectedDataSet);
                  if ( retCpy != 0)
                  {
                     // The selected node's text is used as the exported name.
                     deepCopy.writeProfileDepends(ref exportDataSet, treeView1.SelectedNode.Text);
                     // Writes straight to the export file through the shared adapters, which
                     // updateData repoints to it.
                     updateData(exportDataSet, AppSettings.Default.ConnectionTemplate + m_ExportFile);
                  }
                  break;
               case eTreeLevel.kCategory:
                  int iCatKey = (int)treeView1.SelectedNode.Tag;
                  int retCpyCat = deepCopy.loadCategDepends(iCatKey, ref selectedDataSet);
                  if (retCpyCat != 0)
                  {
                     deepCopy.writeCategDepends(ref exportDataSet, treeView1.SelectedNode.Text);
                     updateData(exportDataSet, AppSettings.Default.ConnectionTemplate + m_ExportFile);
                  }
                  break;
            }
         }
      }

      private void helpStripButton_Click(object sender, EventArgs e)
      {
      }

      /// <summary> Enable or disable buttons and menu items </summary>
      private void enableMenuItems()
      {
         // Sets which actions are enabled for the current selection. Nothing changes when nothing
         // is selected or the root is selected.
         TreeNode selectedNode = treeView1.SelectedNode;
         if (selectedNode == null)
            return;
         int iCurrentDBidx = getCurrentDatabaseArrIdx(selectedNode);
         if (iCurrentDBidx == -1)
            return;

         // A read-only dataset keeps copy and export, which only read it, but blocks rename,
         // delete and import.
         bool bReadOnlyDB = dsAdvanceArray[iCurrentDBidx].ReadOnly;
         eTreeLevel treeLevel = (eTreeLevel)selectedNode.Level;
         // Use needs a profile or category and no unsaved changes, which is shown by Apply being
         // disabled.
         btnUse.Enabled          = (treeLevel == eTreeLevel.kProfile || treeLevel == eTreeLevel.kCategory) && !btnApply.Enabled;
         useStripButton.Enabled  = (treeLevel == eTreeLevel.kProfile || treeLevel == eTreeLevel.kCategory) && !btnApply.Enabled;
         useMenuItem.Enabled     = (treeLevel == eTreeLevel.kProfile || treeLevel == eTreeLevel.kCategory) && !btnApply.Enabled;
         // Every action is turned off first, then the switch below enables what the level allows.
         propertiesMenuItem.Enabled = false;
         propertiesStripButton.Enabled = false;
         copyMenuItem.Enabled = false;
         copyStripButton.Enabled = false;
         deleteMenuItem.Enabled = false;
         deleteStripButton.Enabled = false;
         exportMenuItem.Enabled = false;
         exportStripButton.Enabled = false;
         importMenuItem.Enabled = false;
         importStripButton.Enabled = false;
         // Actions other than Use are only enabled in the first view, so the second view leaves
         // them all disabled.
         if (toolStripButton1.Checked)
         {
            switch (treeLevel)
            {
               // At the group level only import is available, and only into a writable dataset.
               case eTreeLevel.kGeneral:
                  importMenuItem.Enabled = !bReadOnlyDB;
                  importStripButton.Enabled = !bReadOnlyDB;
                  break;
               case eTreeLevel.kProfile:
                  propertiesMenuItem.Enabled = !bReadOnlyDB;
                  propertiesStripButton.Enabled = !bReadOnlyDB;
                  copyMenuItem.Enabled = true;
                  copyStripButton.Enabled = true;
                  deleteMenuItem.Enabled = !bReadOnlyDB;
                  deleteStripButton.Enabled = !bReadOnlyDB;
                  exportMenuItem.Enabled = true;
                  exportStripButton.Enabled = true;
                  importMenuItem.Enabled = !bReadOnlyDB;
                  importStripButton.Enabled = !bReadOnlyDB;
                  break;
               case eTreeLevel.kCategory:
                  copyMenuItem.Enabled = true;
                  copyStripButton.Enabled = true;
                  deleteMenuItem.Enabled = !bReadOnlyDB;
                  deleteStripButton.Enabled = !bReadOnlyDB;
                  exportMenuItem.Enabled = true;
                  exportStripButton.Enabled = true;
                  importMenuItem.Enabled = !bReadOnlyDB;
                  importStripButton.Enabled = !bReadOnlyDB;
                  break;
            }
         }
         else
         {
            // The second view also turns Use off, whatever the level.
            btnUse.Enabled          = false;
            useStripButton.Enabled  = false;
            useMenuItem.Enabled     = false;
         }
      }

      /// <summary> Running autoconnection with selected profiles or category rules </summary>
      private void OnUse(object sender, EventArgs e)
        {
         // Sends the selected profile or category to the host to run and sets the exit status to
         // Use. The form stays open.
         TreeNode selectedNode = treeView1.SelectedNode;
         if (selectedNode == null)
            return;
         eTreeLevel treeLevel = (eTreeLevel)selectedNode.Level;
         // The exit status is set even when the level is neither profile nor category and no call
         // is made.
         m_ExitStatus = AutoConnectionConfig.ExitStatus.eUseConfiguration;
         // Converts the dataset index to the matching eDSN value. Index -1 from the root falls to
         // the last branch, which is the rules database.
         int iDBIdx = getCurrentDatabaseArrIdx(selectedNode);
            // item selected in project path
         if (2 == iDBIdx)
            iDBIdx = (int)eDSN.kProjectDatabase;
            // item selected in user path
         else if (1 == iDBIdx)
            iDBIdx = (int)eDSN.kAddinDatabase;
            // item selected in advance path
         else
            iDBIdx = (int)eDSN.kRulesDatabase;
         // Passes the eDSN value as an int together with the key from the node's Tag.
         switch (treeLevel)
         {
            case eTreeLevel.kProfile:
               m_KernelEvents.OnUseProfile(iDBIdx, (int)selectedNode.Tag);
               break;
            case eTreeLevel.kCategory:
               m_KernelEvents.OnUseCategory(iDBIdx, (int)selectedNode.Tag);
               break;
         }
        }

        /// <summary> Run autoconnection and close window </summary>
      private void btnOK_Click(object sender, EventArgs e)
      {
         // Sets the status before any write, so a failed write leaves eOk set while the window
         // stays open.
         m_ExitStatus = ExitStatus.eOk;
         // OK writes only when there are pending changes. If that write fails, the window stays
         // open with Apply enabled, as after a failed Apply.
         if (btnApply.Enabled && !updateData())
            return;
         // Settings are saved only on a successful OK, not on Cancel.
         SaveUserSettings();
         Close();
      }

        /// <summary> Close window </summary>
      private void btnCancel_Click(object sender, EventArgs e)
      {
         // Closes without writing, so dataset changes not yet applied are dropped.
         m_ExitStatus = AutoConnectionConfig.ExitStatus.eCancel;
         Close();
      }

        /// <summary> Save configuration, without close window</summary>
      private void btnApply_Click(object sender, EventArgs e)
        {
            // Apply writes every writable dataset and then allows Use again. If a table fails,
            // Apply stays enabled and Use blocked, as the changes are not all saved.
            if (!updateData())
               return;
            // Only btnUse is re-enabled here. The toolbar and menu Use entries follow the next
            // time enableMenuItems runs on a selection change.
            btnApply.Enabled    = false;
            btnUse.Enabled      = true;
        }

        /// <summary> Set connection string to all TableAdapters </summary>
      private void setTableAdaptersConnection(string _connectionString)
      {
         // One connection object is shared by all eighteen adapters, so every fill or update runs
         // against a single database at a time.
         OdbcConnection conn = new OdbcConnection(_connectionString);
         if (conn != null)
         {
            this.autoConnectionParamSetItemsTableAdapter.Connection = conn;
            this.autoConnectionObjectsOrderForJointsTableAdapter.Connection = conn;
            this.autoConnectionModelRolesItemsTableAdapter.Connection = conn;
            this.autoConnectionModelRolesTableAdapter.Connection = conn;
            this.autoConnectionInputSetTableAdapter.Connection = conn;
            this.autoConnectionInputObjectsTableAdapter.Connection = conn;
            this.autoConnectionInputObjectCondSetTableAdapter.Connection = conn;
            this.autoConnectionInputObjectCondItemsTableAdapter.Connection = conn;
            this.autoConnectionGeomConditionsTableAdapter.Connection = conn;
            this.autoConnectionConfigTableAdapter.Connection = conn;
            this.autoConnectionCategoriesItemsDescTableAdapter.Connection = conn;
            this.autoConnectionCategoriesTableAdapter.Connection = conn;
            this.autoConnectionProfilesTableAdapter.Connection = conn;
            this.autoConnectionCategoriesItemsTableAdapter.Connection = conn;
            this.autoConnectionRuleSettingsGeneralTableAdapter.Connection = conn;
            this.autoConnectionRuleSettingsProfilesTableAdapter.Connection = conn;
            this.autoConnectionRuleSettingsCategoriesTableAdapter.Connection = conn;
            this.autoConnectionRuleSettingsConfigurationsTableAdapter.Connection = conn;
         }
      }

      /// <summary> List of Databses and loading their content into dataset #0 = program,#1 = user,#2 = project </summary>
      private void fillDataSetArray()
      {
         // Checks, repairs and loads the databases in slot order. Anything that fails sets the
         // matching critical error flag.
         string[] strMissingTables;
            // check Rules database dsn
         if (!dbReaderUtility.isValidDatabase(
            DotNetRoots.DataSources.getDBConnectionString(eDSN.kRulesDatabase), 
            out strMissingTables))
         {
            // Without a valid rules database nothing is loaded at all.
            m_bAstorRulesDatabaseCriticalError = true;
            return;
         }
         // Counts how many slots to load, starting at one for the rules slot.
         int iLastLoadedArr = (int)getIndexFromDateSource(eDSN.kRulesDatabase) + 1;

            // check ADDIN database dsn, create not exist
         if (!dbReaderUtility.isValidDatabase(
            DotNetRoots.DataSources.getDBConnectionString(eDSN.kAddinDatabase), 
             out strMissingTables))
         {
            // Creates each table missing from the user database. The slot is counted only if every
            // creation succeeds.
            bool bCreated = true;
            foreach (string tableName in strMissingTables)
            {
               if (!DbTools.createTable(DotNetRoots.DataSources.getDBConnectionString(eDSN.kAddinDatabase),tableName))
               {
                  bCreated = false;
                  m_bAstorAddinDatabaseCriticalError = true;
                  break;
               }
            }
            if (bCreated)
               iLastLoadedArr++;
         }
         else
            iLastLoadedArr++;

         // check project database dsn, create not exist
         if (isValidProjectDSN())
         if
            (
               !dbReaderUtility.isValidDatabase(
               DotNetRoots.DataSources.getDBConnectionString(eDSN.kProjectDatabase),
               out strMissingTables)
            )
         {
            bool bCreated = true;
            foreach (string tableName in strMissingTables)
            {
               if (!DbTools.createTable(DotNetRoots.DataSources.getDBConnectionString(eDSN.kProjectDatabase),tableName))
               {
                  bCreated = false;
                  m_bAstorProjectDatabaseCriticalError = true;
                  break;
               }
            }
            if(bCreated)
               iLastLoadedArr++;
         }
         else
            iLastLoadedArr++;

         // The else branches above belong to the inner ifs, so an unmatched project connection
         // adds nothing to the count. For example, valid rules and user databases without a
         // matching project give a count of 2, and slots 0 and 1 are loaded.
         for (int i = 0 ; i < iLastLoadedArr; i++)
         {
            eDSN dsNum = getDataSourceFromIndex(i);
            // Each slot is loaded from the connection string of its data source kind.
            if (!fillData(ref dsAdvanceArray[i], DotNetRoots.DataSources.getDBConnectionString(dsNum)))
            {
               // A load failure flags the slot's database, and FillTreeView then leaves that group
               // out or, for rules, builds nothing.
               switch (i)
               {
                  case 0:
                     m_bAstorRulesDatabaseCriticalError = true;
                     break;
                  case 1:
                     m_bAstorAddinDatabaseCriticalError = true;
                     break;
                  case 2:
                     m_bAstorProjectDatabaseCriticalError = true;
                     break;
                  default:
                     break;
               }
            }
         }
      }

      /// <summary> Return index of dataset in arrDataset for selected TreeNode </summary>
      private int getCurrentDatabaseArrIdx(TreeNode curSel)
      {
         // Returns the dataset index of the database group a node belongs to, or -1 for a null
         // node or the root.
         int ret = -1;
         if (curSel != null)
         {
            int lvl = curSel.Level;
            if (lvl >= 1)
            {
               TreeNode curSubLevel = curSel;
               // Climbs to the level 1 ancestor. For example, a category at level 3 goes to its
               // profile at level 2 and then to the group at level 1.
               while (curSubLevel.Level > 1)
                  curSubLevel = curSubLevel.Parent;
               // Group nodes store their dataset index as an int in Tag.
               ret = (int)(curSubLevel.Tag);
            }
            else
               ret = -1;
         }
         return ret;
      }
      
        /// <summary> UpdateData source to database with table adapter </summary>
      private bool updateData(dsAdvance source, string _connectionString)
      {
         // Writes every table of one dataset to the database named by the connection string, and
         // returns false if any table failed.
         setTableAdaptersConnection(_connectionString);
            // update AutoConnectionConfigTable.
         bool bret = true;
         // Each table has its own try so one failure does not stop the rest. Tables already
         // written stay written when a later one fails.
         try
         {
         this.autoConnectionConfigTableAdapter.Update(source.AutoConnectionConfig);
      }
         catch (System.Exception)
            {
            bret = false;
      }
         // update AutoConnectionCategories
         try
         {
         this.autoConnectionCategoriesTableAdapter.Update(source.AutoConnectionCategories);
      }
         catch (System.Exception)
      {
            bret = false;
         }
         // update AutoConnectionProfiles
         try
         {
            this.autoConnectionProfilesTableAdapter.Update(source.AutoConnectionProfiles);
         }
         catch (System.Exception)
         {
            bret = false;
         }
         // update AutoConnectionCategoriesItemsDesc
         try
            {
            this.autoConnectionCategoriesItemsDescTableAdapter.Update(source.AutoConnectionCategoriesItemsDesc);
            }
         catch (System.Exception)
            {
            bret = false;
            }
         // update AutoConnectionGeomConditions
         try
            {
            this.autoConnectionGeomConditionsTableAdapter.Update(source.AutoConnectionGeomConditions);
            }
         catch (System.Exception)
            {
            bret = false;
            }
         // update AutoConnectionInputObjectCondItems
         try
            {
            this.autoConnectionInputObjectCondItemsTableAdapter.Update(source.AutoConnectionInputObjectCondItems);
            }
         catch (System.Exception)
            {
            bret = false;
            }
         // update AutoConnectionInputObjectCondSet
         try
            {
            this.autoConnectionInputObjectCondSetTableAdapter.Update(source.AutoConnectionInputObjectCondSet);
            }
         catch (System.Exception)
            {
            bret = false;
            }
         // update AutoConnectionInputObjects
         try
            {
            this.autoConnectionInputObjectsTableAdapter.Update(source.AutoConnectionInputObjects);
            }
         catch (System.Exception)
            {
            bret = false;
            }
         // update AutoConnectionInputSet
         try
            {
            this.autoConnectionInputSetTableAdapter.Update(source.AutoConnectionInputSet);
            }
         catch (System.Exception)
            {
            bret = false;
            }
         // update AutoConnectionModelRoles
         try
            {
            this.autoConnectionModelRolesTableAdapter.Update(source.AutoConnectionModelRoles);
            }
         catch (System.Exception)
            {
            bret = false;
            }
         // update AutoConnectionModelRolesItems
         try
            {
            this.autoConnectionModelRolesItemsTableAdapter.Update(source.AutoConnectionModelRolesItems);
            }
         catch (System.Exception)
            {
            bret = false;
            }
         // update AutoConnectionObjectsOrderForJoints
         try
            {
            this.autoConnectionObjectsOrderForJointsTableAdapter.Update(source.AutoConnectionObjectsOrderForJoints);
            }
         catch (System.Exception)
            {
            bret = false;
            }
         // update AutoConnectionCategoriesItems
         try
            {
            this.autoConnectionCategoriesItemsTableAdapter.Update(source.AutoConnectionCategoriesItems);
            }
         catch (System.Exception)
            {
            bret = false;
            }
         // update AutoConnectionParamSetItems
         try
            {
            // Parameter set items are written through a custom adapter method that takes the whole
            // dataset.
            this.autoConnectionParamSetItemsTableAdapter.updateParamSetItemsTableArray(source); ;
            }
         catch (System.Exception)
            {
            bret = false;
            }
         // update AutoConnectionRuleSettingsGeneral
         try
            {
            this.autoConnectionRuleSettingsGeneralTableAdapter.Update(source.AutoConnectionRuleSettingsGeneral);
            }
         catch (System.Exception)
            {
            bret = false;
            }
         // update AutoConnectionRuleSettingsProfiles
         try
            {
            this.autoConnectionRuleSettingsProfilesTableAdapter.Update(source.AutoConnectionRuleSettingsProfiles);
         }
         catch (System.Exception)
            {
            bret = false;
            }
         // update AutoConnectionRuleSettingsCategories
        try
            {
            this.autoConnectionRuleSettingsCategoriesTableAdapter.Update(source.AutoConnectionRuleSettingsCategories);
         }
         catch (System.Exception)
            {
            bret = false;
            }
         // update AutoConnectionRuleSettingsConfigurations
        try
            {
            this.autoConnectionRuleSettingsConfigurationsTableAdapter.Update(source.AutoConnectionRuleSettingsConfigurations);
            }
        catch (System.Exception)
        {
            bret = false;
        }
        // True only if no table update threw.
        return bret;
      }

      /// <summary> Write all DataSet to databases; false if any table failed </summary>
      private bool updateData()
      {
         // Writes each dataset whose slot falls in the range k to n-1.
         bool bret = true;
         int k = 0;
         int n = 3;
         // A read-only rules dataset is skipped by starting at slot 1.
         if (dsAdvanceArray[(int)getIndexFromDateSource(eDSN.kRulesDatabase)].ReadOnly)
            k = 1;
         // Without a project connection that matches the drawing, slot 2 is skipped. For example,
         // read-only rules and no project leave only slot 1.
         if (!isValidProjectDSN())
            n = 2;
         while (k < n)
         {
            eDSN eDS = getDataSourceFromIndex(k);
            // Each slot is written to the database of its own data source kind.
            if (!updateData(dsAdvanceArray[k], DotNetRoots.DataSources.getDBConnectionString(eDS)))
               bret = false;
            k++;
         }
         return bret;
      }

      /// <summary> Set enable to Apply button and Disable to use button </summary>
      public void setChanged()
      {
         // Enables Apply and blocks every Use control until the pending changes are written.
         btnApply.Enabled        = true;
         btnUse.Enabled          = false;
         useStripButton.Enabled  = false;
         useMenuItem.Enabled     = false;
      }

      /// <summary> Saving user settings to config.user </summary>
      private void SaveUserSettings()
      {
            // Save tree level type
         AppSettings.Default.CurrentView                 = toolStripButton1.Checked;
            // Save selected tree node
         if (treeView1.SelectedNode != null)
            AppSettings.Default.SelectedNodeFullPath     = treeView1.SelectedNode.FullPath;
            // Save splitter position
         AppSettings.Default.SplitterDistance            = splitContainer1.SplitterDistance;
            // Save category column widths
         AppSettings.Default.InputSetColumnWidth         = ctrlCategory.InputSetColumnWidth;
         // Column widths of both panels are read from the panels so RestoreUserSettings can apply
         // them next time.
         AppSettings.Default.InputCondsColumnWidth       = ctrlCategory.InputCondsColumnWidth;
         AppSettings.Default.RuleColumnWidth             = ctrlCategory.RuleColumnWidth;
         AppSettings.Default.ObjectOrderColumnWidth      = ctrlCategory.ObjectOrderColumnWidth;
         AppSettings.Default.DefaultSettingsColumnWidth  = ctrlCategory.DefaultSettingsColumnWidth;
            // Save joints window column widths
         AppSettings.Default.InputSetColumnWidth_JDS     = ctrlJointsDefaultSettings.InputSetColumnWidth;
         AppSettings.Default.InputCondsColumnWidth_JDS   = ctrlJointsDefaultSettings.InputCondsColumnWidth;
         AppSettings.Default.RuleColumnWidth_JDS         = ctrlJointsDefaultSettings.RuleColumnWidth;
         AppSettings.Default.DefaultCommentColumnWidth_JDS = ctrlJointsDefaultSettings.DefaultSettingsColumnWidth;
            // Save window size and position
         if (WindowState == FormWindowState.Maximized)
            AppSettings.Default.dlgIsMaximized = true;
         else
         {
            // Size and location are stored only when the window is not maximized, so a maximized
            // close keeps the last normal bounds.
            AppSettings.Default.dlgIsMaximized  = false;
            AppSettings.Default.dlgSize         = Size;
            AppSettings.Default.dlgLocation     = DesktopLocation;
      }
         // Writes the user settings file once, after all values are set.
         AppSettings.Default.Save();
      }

        /// <summary> Restore user settings from config.user</summary>
      private void RestoreUserSettings()
      {
            // Retore selected node
         SelectNode(AppSettings.Default.SelectedNodeFullPath);
            // Retore window size and position
         if (AppSettings.Default.dlgIsMaximized) WindowState = FormWindowState.Maximized;
         else
         {
            // Restores the bounds only when the window was not maximized.
            Size                = AppSettings.Default.dlgSize;
            DesktopLocation     = AppSettings.Default.dlgLocation;
         }
            // Restore SplitterPosition
         splitContainer1.SplitterDistance                = AppSettings.Default.SplitterDistance;
         // Restore category column widths
         ctrlCategory.InputSetColumnWidth                = AppSettings.Default.InputSetColumnWidth;
         // Column widths go back to both panels, even if only one of them is shown.
         ctrlCategory.InputCondsColumnWidth              = AppSettings.Default.InputCondsColumnWidth;
         ctrlCategory.RuleColumnWidth                    = AppSettings.Default.RuleColumnWidth;
         ctrlCategory.ObjectOrderColumnWidth             = AppSettings.Default.ObjectOrderColumnWidth;
         ctrlCategory.DefaultSettingsColumnWidth         = AppSettings.Default.DefaultSettingsColumnWidth;
         // Restore joints window column widths
         ctrlJointsDefaultSettings.InputSetColumnWidth   = AppSettings.Default.InputSetColumnWidth_JDS;
         ctrlJointsDefaultSettings.InputCondsColumnWidth = AppSettings.Default.InputCondsColumnWidth_JDS;
         ctrlJointsDefaultSettings.RuleColumnWidth       = AppSettings.Default.RuleColumnWidth_JDS;
         ctrlJointsDefaultSettings.DefaultSettingsColumnWidth = AppSettings.Default.DefaultCommentColumnWidth_JDS;
      }

      private bool isValidProjectDSN()
        {
         // Returns true only when the project connection opens and points to the drawing's project
         // database.
         string projDatbsToCompar = DbTools.getProjectDatabasePath(m_strDwgFullPathName);
         
            // we have prject.mdb
         if (projDatbsToCompar != null)
         {
               // chech current projdsn to drawing path
            using (OdbcConnection projConn = new OdbcConnection(DotNetRoots.DataSources.getDBConnectionString(eDSN.kProjectDatabase)))
            {
               try
               {
                  // Any SystemException during Open is caught and the method returns false.
                  projConn.Open();
                  // Compares the drawing's path against either the connection's database name plus
                  // .mdb or its DataSource, ignoring case.
                  string projDsnPath = projConn.Database + ".mdb";
                  // projdsn is already valid (the SQLite driver names the file as the data source)
                  if (projDatbsToCompar.Equals(projDsnPath, StringComparison.InvariantCultureIgnoreCase)
                     || projDatbsToCompar.Equals(projConn.DataSource, StringComparison.InvariantCultureIgnoreCase))
                     return true;
               }
               catch (System.SystemException)
               { }
            }
         }
         // Also reached when the drawing has no project database path.
         return false;
        }

        /// <summary> Create empty database with default enries, for importing or exporting </summary>
      private bool createExportDb(string _filePath)
        {
         // Only a rooted path is accepted. An existing file is kept as it is and reported as
         // ready.
         if (!Path.IsPathRooted(_filePath))
            return false;
         if (!File.Exists(_filePath))
         {
               // Reads the install folder from the registry. GetValue gives null when the key is
               // missing and the empty default when the value is missing, and both end the method.
               String asInsDir = (String)Microsoft.Win32.Registry.GetValue(AppSettings.Default.ASInstallRegKeyName, AppSettings.Default.ASInstallRegValueName, "");
            if (asInsDir == null) return false;
            if (asInsDir == "") return false;
            // The template database is in the Kernel\Data folder under the install folder.
            string strSourcePath = asInsDir + "\\Kernel\\Data\\model.mdb";
                try
                    {
                    // A failed copy returns false instead of throwing.
                    File.Copy(strSourcePath, _filePath);
                    }
                catch (System.Exception)
                    {
                    return false;
                    }
         }
         // True when the file already existed or the template copy succeeded.
         return true;
        }

        /// <summary> Filling the dsadvance with data from speciafied database </summary>
      private bool fillData(ref dsAdvance datasource, string _connectionString)
      {
         // Repoints the shared adapters first, so this fill reads from the given database.
         setTableAdaptersConnection(_connectionString);

         try
         {
            // ClearBeforeFill is set on every adapter, so each table is emptied before it is
            // filled again.
            this.autoConnectionProfilesTableAdapter.Fill(datasource.AutoConnectionProfiles);
            this.autoConnectionCategoriesTableAdapter.Fill(datasource.AutoConnectionCategories);
            this.autoConnectionConfigTableAdapter.Fill(datasource.AutoConnectionConfig);
            this.autoConnectionRuleSettingsGeneralTableAdapter.Fill(datasource.AutoConnectionRuleSettingsGeneral);
            this.autoConnectionRuleSettingsProfilesTableAdapter.Fill(datasource.AutoConnectionRuleSettingsProfiles);
            this.autoConnectionRuleSettingsCategoriesTableAdapter.Fill(datasource.AutoConnectionRuleSettingsCategories);
            this.autoConnectionRuleSettingsConfigurationsTableAdapter.Fill(datasource.AutoConnectionRuleSettingsConfigurations);
            this.autoConnectionInputSetTableAdapter.Fill(datasource.AutoConnectionInputSet);
            this.autoConnectionInputObjectCondSetTableAdapter.Fill(datasource.AutoConnectionInputObjectCondSet);
            this.autoConnectionObjectsOrderForJointsTableAdapter.Fill(datasource.AutoConnectionObjectsOrderForJoints);
            this.autoConnectionModelRolesItemsTableAdapter.Fill(datasource.AutoConnectionModelRolesItems);
            this.autoConnectionModelRolesTableAdapter.Fill(datasource.AutoConnectionModelRoles);
            this.autoConnectionInputObjectsTableAdapter.Fill(datasource.AutoConnectionInputObjects);
            this.autoConnectionInputObjectCondItemsTableAdapter.Fill(datasource.AutoConnectionInputObjectCondItems);
            this.autoConnectionGeomConditionsTableAdapter.Fill(datasource.AutoConnectionGeomConditions);
            this.autoConnectionCategoriesItemsDescTableAdapter.Fill(datasource.AutoConnectionCategoriesItemsDesc);
            this.autoConnectionCategoriesItemsTableAdapter.Fill(datasource.AutoConnectionCategoriesItems);
            // Creates the joint tables before the parameter set items are filled.
            dbReaderUtility.createJointTables(_connectionString);
            this.autoConnectionParamSetItemsTableAdapter.fillParamSetItemsTableArray(datasource);
         }
         catch (System.Exception)
         {
            // A failure partway through leaves the tables filled before it in place and returns
            // false.
            return false;
         }
         return true;
      }

        /// <summary> Creates and register a new project database </summary>
      public bool createProjectDatabase()
      {
         // Copies the template database to the drawing's project path if needed, registers it,
         // adds missing tables and loads slot 2.
         string projDataBsToCreate = DbTools.getProjectDatabasePath(m_strDwgFullPathName);
            // if project.mdb not exist
         if (!File.Exists(projDataBsToCreate))
            {
            // Same install folder lookup as createExportDb.
            String asInsDir = (String)Microsoft.Win32.Registry.GetValue(AppSettings.Default.ASInstallRegKeyName, AppSettings.Default.ASInstallRegValueName, "");
            if (asInsDir == null) return false;
            if (asInsDir == "") return false;

            string strSourcePath = asInsDir + "\\Kernel\\Data\\model.mdb";
                try
                    {
               // A failed copy returns false before anything is registered.
               File.Copy(strSourcePath, projDataBsToCreate);
                    }
                catch (System.Exception)
                    {
                    return false;
                    }
            }
            // register project.mdb
         DbTools.registProject(projDataBsToCreate);
         // After registering, the project connection is checked, and any table it lacks is
         // created.
         string[] strCreateMissingTables;
            // check project database dsn, create not exist
         if (!dbReaderUtility.isValidDatabase(
            DotNetRoots.DataSources.getDBConnectionString(eDSN.kProjectDatabase),
            out strCreateMissingTables))
            {
            foreach (string tableName in strCreateMissingTables)
            {
               if (!DbTools.createTable(DotNetRoots.DataSources.getDBConnectionString(eDSN.kProjectDatabase),tableName))
               {
                  m_bAstorProjectDatabaseCriticalError = true;
                  return false;
               }
            }
         }
         // Slot 2 is reloaded from the project database, and the load result decides the return
         // value.
         return fillData(ref dsAdvanceArray[2], DotNetRoots.DataSources.getDBConnectionString(eDSN.kProjectDatabase));
      }

      /// <summary> Open and select node in the treeView by full path name </summary>
      private void SelectNode(string strFullPath)
      {
         // Walks the tree one level at a time along a saved FullPath and selects the deepest node
         // it reaches.
         if (string.IsNullOrEmpty(strFullPath))
            return;
         // Splits the path on the tree's PathSeparator, which the designer sets to a marker that
         // is unlikely to appear in names.
         string[] strNodeTextArray = strFullPath.Split(new string[] { treeView1.PathSeparator }, StringSplitOptions.RemoveEmptyEntries);
         TreeNodeCollection nodes = treeView1.Nodes;
            TreeNode parentFound = null;
         foreach (string nodeText in strNodeTextArray)
            {
                // Find matches node Name, not Text, searching only the current level. Groups,
                // profiles and categories set Name to their text, so this search works for them.
                TreeNode[] foundNodes = nodes.Find(nodeText, false);

                // With no match, the method selects the last node found, or selects nothing if
                // none was found yet.
                if (0 == foundNodes.Length)
                {
                    if (null == parentFound)
                        break;
                    treeView1.SelectedNode = parentFound;
                    return;
                }

                // Find the first Node that we have not yet visited
               TreeNode toVisitNode = foundNodes[0];
               // Among same-named siblings it takes the first whose FullPath is part of the target
               // path.
               foreach (TreeNode toVisitNodeTemp in foundNodes)
                {
                  if (strFullPath.Contains(toVisitNodeTemp.FullPath))
                  {
                     toVisitNode = toVisitNodeTemp;
                     parentFound = toVisitNode;
                     break;
                  }
                }

                // If we are at the last node, then mark as selcted in the UI
                if (toVisitNode.FullPath == strFullPath)
                {
                    // Selecting the final node raises AfterSelect, which fills the right-hand
                    // pane.
                    treeView1.SelectedNode = toVisitNode;
                }

                // The search goes down into the chosen node's children for the next part of the
                // path.
                nodes = toVisitNode.Nodes;
            }
            return;
      }

      /// <summary>
      /// Makes the two view buttons act as a radio pair, and rebuilds the tree when the view
      /// changes.
      /// </summary>
      private void toolStripButton_Click(object sender, EventArgs e)
      {
         bool bRefillTree = false;
         if (((ToolStripButton)sender) == toolStripButton1)
         {
            // CheckOnClick has already flipped the clicked button. If both are now checked, the
            // other is cleared and the tree is rebuilt; if the clicked one was unchecked, it is
            // checked again with no rebuild.
            if (toolStripButton1.Checked == toolStripButton2.Checked && toolStripButton1.Checked)
            {
               toolStripButton2.Checked = false;
               bRefillTree = true;
            }
            else if (!toolStripButton1.Checked)
               toolStripButton1.Checked = true;
         }
         else
         {
            if (toolStripButton2.Checked == toolStripButton1.Checked && toolStripButton2.Checked)
            {
               toolStripButton1.Checked = false;
               bRefillTree = true;
            }
            else if (!toolStripButton2.Checked)
               toolStripButton2.Checked = true;
         }

         // Rebuilds the tree for the new view and tries to reselect the previous node by its full
         // path.
         if (bRefillTree)
         {
            string strCurFullPath = "";
            if(treeView1.SelectedNode != null)
               strCurFullPath = treeView1.SelectedNode.FullPath;
            FillTreeView();
            SelectNode(strCurFullPath);
         }
      }

      /// <summary> Get the right dataset array index for database </summary>
      private int getIndexFromDateSource(eDSN eDS)
      {
         // Maps a data source kind to its dataset slot. Any other value falls back to slot 0.
         int iRet = 0;
         switch (eDS)
         {
            case eDSN.kRulesDatabase:
               iRet = 0;
               break;
            case eDSN.kAddinDatabase:
               iRet = 1;
               break;
            case eDSN.kProjectDatabase:
               iRet = 2;
               break;
         }
         return iRet;
      }

      private eDSN getDataSourceFromIndex(int idx)
      {
         // The inverse of getIndexFromDateSource. Any index other than 1 or 2 falls back to the
         // rules database.
         eDSN eDS = eDSN.kRulesDatabase;
         switch (idx)
         {
            case 0:
               eDS = eDSN.kRulesDatabase;
               break;
            case 1:
               eDS = eDSN.kAddinDatabase;
               break;
            case 2:
               eDS = eDSN.kProjectDatabase;
               break;
         }
         return eDS;
      }
   }
}
