// Stand-in for Excel's window and for the VSTO runtime's part in loading an add-in:
// mono Excel.exe ADDIN.dll [SHEET.csv ...] opens a workbook with a sheet per CSV file, loads the add-in,
// makes its ribbons and shows their tabs; closing the window closes the workbook and shuts the add-in down.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Microsoft.Office.Tools;
using Microsoft.Office.Tools.Ribbon;
using Microsoft.VisualBasic.FileIO;
using Microsoft.VisualStudio.Tools.Applications.Runtime;
using Excel = Microsoft.Office.Interop.Excel;

namespace ExcelHost
{
    public class Host : IServiceProvider
    {
        public readonly Excel.Application Application;
        public readonly AddInBase AddIn;
        public readonly List<RibbonBase> Ribbons;

        /// <summary>Loads the add-in as VSTO does: the StartupObject class, Initialize, InitializeDataBindings,
        /// FinishInitialization (Startup); then each ribbon class, whose Load is raised.</summary>
        public Host(Assembly addIn, Excel.Application application)
        {
            Application = application;
            var factory = new Microsoft.Office.Tools.Excel.ApplicationFactory();
            AddIn = (AddInBase)Activator.CreateInstance(addIn.GetTypes().Single(t => t.IsDefined(typeof(StartupObjectAttribute), false)), factory, this);
            AddIn.Initialize();
            AddIn.InitializeDataBindings();
            AddIn.FinishInitialization();
            foreach (var type in addIn.GetTypes().Where(t => t.IsSubclassOf(typeof(RibbonBase)) && !t.IsAbstract))
                Activator.CreateInstance(type);
            Ribbons = factory.GetRibbonFactory().Ribbons;
            Ribbons.ForEach(r => r.OnLoad());
        }

        public object GetService(Type serviceType) { return serviceType == typeof(Excel.Application) ? Application : null; }

        /// <summary>Closes the workbook (WorkbookBeforeClose) and, unless a handler cancelled, shuts the add-in down.</summary>
        public bool Close()
        {
            if (!Application.ActiveWorkbook.Close())
                return false;
            AddIn.OnShutdown();
            return true;
        }

        [STAThread]
        static void Main(string[] args)
        {
            var application = new Excel.Application();
            var book = application.OpenWorkbook(args.Skip(1).Select(Path.GetFileNameWithoutExtension).DefaultIfEmpty("Sheet1").ToArray());
            for (int i = 1; i < args.Length; i++)
                using (var parser = new TextFieldParser(args[i]))
                {
                    parser.SetDelimiters(",");
                    for (int row = 1; !parser.EndOfData; row++)
                    {
                        // Every field is stored as a string, so Value2 of a numeric cell gives a
                        // string here, whereas Excel opening a CSV turns numeric text into
                        // numbers.
                        var fields = parser.ReadFields();
                        for (int column = 1; column <= fields.Length; column++)
                            book.Worksheets[i - 1].Cells[row, column].Value2 = fields[column - 1];
                    }
                }
            System.Windows.Forms.Application.Run(new RibbonWindow(new Host(Assembly.LoadFrom(args[0]), application)));
        }
    }

    /// <summary>One page per ribbon tab that has groups: its visible groups, buttons and labels, redrawn when they change.</summary>
    class RibbonWindow : Form
    {
        readonly List<Tuple<RibbonTab, FlowLayoutPanel>> pages = new List<Tuple<RibbonTab, FlowLayoutPanel>>();

        public RibbonWindow(Host host)
        {
            Text = "Excel (stand-in) - " + string.Join(", ", host.Application.Worksheets.Select(s => s.Name));
            Width = 900;
            Height = 260;
            var tabs = new TabControl { Dock = DockStyle.Fill };
            foreach (var tab in host.Ribbons.SelectMany(r => r.Tabs).Where(t => t.Groups.Count > 0))
            {
                var panel = new FlowLayoutPanel { Dock = DockStyle.Fill, FlowDirection = FlowDirection.RightToLeft };
                var page = new TabPage(tab.Label);
                page.Controls.Add(panel);
                tabs.TabPages.Add(page);
                pages.Add(Tuple.Create(tab, panel));
                foreach (var component in tab.Groups.Concat(tab.Groups.SelectMany(g => g.Items)).Cast<RibbonComponent>())
                    component.Changed += (s, e) => Render();
            }
            Controls.Add(tabs);
            FormClosing += (s, e) => e.Cancel = !host.Close();
            Render();
        }

        void Render()
        {
            foreach (var page in pages)
            {
                page.Item2.Controls.Clear();
                foreach (var group in page.Item1.Groups.Where(g => g.Visible))
                {
                    var items = new FlowLayoutPanel { Dock = DockStyle.Fill, FlowDirection = FlowDirection.RightToLeft };
                    var box = new GroupBox { Text = group.Label, Width = 40 + 130 * group.Items.Count(i => i.Visible), Height = 170 };
                    foreach (var item in group.Items.Where(i => i.Visible))
                    {
                        var button = item as RibbonButton;
                        Control control = button == null ? (Control)new Label { Text = item.Label, AutoSize = true } : new Button { Text = item.Label, Width = 120, Height = 60 };
                        if (button != null)
                            control.Click += (s, e) => button.PerformClick();
                        items.Controls.Add(control);
                    }
                    box.Controls.Add(items);
                    page.Item2.Controls.Add(box);
                }
            }
        }
    }
}
