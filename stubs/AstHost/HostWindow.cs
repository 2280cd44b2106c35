// Stand-in for the host program: its windows. The main window owns the dialogs the host starts; the
// property sheet shows the pages a rule or design module hands over by window handle, one tab a page.
// With a picture file the window is saved as a PNG once shown and then closed (for runs under xvfb-run).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Reflection;
using System.Windows.Forms;
using AstSTEELAUTOMATIONLib;

namespace AstHost
{
    internal static class HostWindow
    {
        /// <summary>The prompt text of a prompt id (the number itself when the database has none).</summary>
        public static string Prompt(int id)
        {
            if (id == 0)
                return "";
            try
            {
                string text = new DSCODBCCOMLib.OdbcUtilsClass().GetUPSString(id);
                if (!string.IsNullOrEmpty(text))
                    return text;
            }
            catch (Exception)
            {
            }
            return id.ToString();
        }

        /// <summary>Shows the pages as tabs of a property sheet; each page's CurrentRule is the rule when
        /// the page has one and it is not set yet.</summary>
        public static void ShowPages(string title, IEnumerable<RulePage> pages, object rule, string picture)
        {
            Form sheet = new Form { Text = title, StartPosition = FormStartPosition.Manual, Location = new Point(0, 0) };
            TabControl tabs = new TabControl { Dock = DockStyle.Fill };
            sheet.Controls.Add(tabs);
            Size largest = new Size(300, 200);
            foreach (RulePage page in pages)
            {
                Control control = Control.FromHandle(new IntPtr(page.hWnd));
                TabPage tab = new TabPage(page.title != 0 ? Prompt(page.title) : "page " + (tabs.TabPages.Count + 1));
                tabs.TabPages.Add(tab);
                if (control == null)
                {
                    tab.Controls.Add(new Label { Text = "no window " + page.hWnd, AutoSize = true });
                    continue;
                }
                PropertyInfo current = control.GetType().GetProperty("CurrentRule");
                if (rule != null && current != null && current.CanWrite && current.GetValue(control, null) == null)
                    current.SetValue(control, rule, null);
                control.Location = new Point(0, 0);
                tab.Controls.Add(control);
                control.Show();
                largest = new Size(Math.Max(largest.Width, control.Width), Math.Max(largest.Height, control.Height));
                foreach (Control child in control.Controls)
                    largest = new Size(Math.Max(largest.Width, child.Right + 8), Math.Max(largest.Height, child.Bottom + 8));
                control.Size = largest;
            }
            sheet.ClientSize = new Size(largest.Width + 16, largest.Height + 40);
            Show(sheet, picture);
        }

        /// <summary>Runs a window until it is closed, or only until it is saved as a picture.</summary>
        public static void Show(Form window, string picture)
        {
            if (picture != null)
            {
                Timer timer = new Timer { Interval = 1500 };
                timer.Tick += delegate
                {
                    timer.Stop();
                    Save(window, picture);
                    // The window's dialogs are closed, else the window itself.
                    List<Form> others = new List<Form>();
                    foreach (Form form in Application.OpenForms)
                        if (form.TopLevel && form != window)
                            others.Insert(0, form);
                    foreach (Form form in others)
                        form.Close();
                    if (others.Count == 0)
                        window.Close();
                };
                window.Load += delegate { timer.Start(); };
            }
            Application.Run(window);
        }

        /// <summary>Saves what the screen shows of the program's windows.</summary>
        public static void Save(Form window, string picture)
        {
            Rectangle bounds = window.Bounds;
            foreach (Form open in Application.OpenForms)
                if (open.Visible && open.TopLevel)
                    bounds = Rectangle.Union(bounds, open.Bounds);
            bounds.Intersect(Screen.PrimaryScreen.Bounds);
            using (Bitmap bitmap = new Bitmap(bounds.Width, bounds.Height))
            {
                using (Graphics g = Graphics.FromImage(bitmap))
                    g.CopyFromScreen(bounds.Location, Point.Empty, bounds.Size);
                bitmap.Save(picture, ImageFormat.Png);
            }
            Console.WriteLine("picture " + System.IO.Path.GetFullPath(picture));
        }
    }
}
