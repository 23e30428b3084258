// Stand-in for the Visual Studio Tools for Office runtime (Microsoft.Office.Tools, its Excel and Ribbon parts,
// Microsoft.Office.Core's ribbon enum), which needs Office itself: the add-in base class, the collections it
// creates and the ribbon controls, which tell the host when their Label or Visible changes.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;

namespace Microsoft.VisualStudio.Tools.Applications.Runtime
{
    [AttributeUsage(AttributeTargets.Class)]
    public sealed class StartupObjectAttribute : Attribute
    {
        public StartupObjectAttribute(int order) { }
    }
}

namespace Microsoft.Office.Core
{
    public enum RibbonControlSize { RibbonControlSizeRegular = 0, RibbonControlSizeLarge = 1 }
}

namespace Microsoft.Office.Tools
{
    public class AddInBase : Component, ISupportInitialize
    {
        readonly IServiceProvider serviceProvider;

        public AddInBase(Excel.ApplicationFactory factory, IServiceProvider serviceProvider, string primaryCookie, string identifier)
        {
            this.serviceProvider = serviceProvider;
        }

        public event EventHandler Startup;
        public event EventHandler Shutdown;

        /// <summary>No cached data: the stand-in host has no document cache.</summary>
        protected object DataHost { get { return null; } }

        protected internal virtual void Initialize() { }
        protected internal virtual void InitializeDataBindings() { }
        protected internal virtual void FinishInitialization() { }
        protected internal virtual void OnStartup() { if (Startup != null) Startup(this, EventArgs.Empty); }
        protected internal virtual void OnShutdown() { if (Shutdown != null) Shutdown(this, EventArgs.Empty); }

        protected T GetHostItem<T>(Type type, string primaryCookie) { return (T)serviceProvider.GetService(type); }

        public void BeginInit() { }
        public void EndInit() { }
    }

    /// <summary>
    /// Excel's CustomTaskPanes collection can add and list task panes, while this stub has only
    /// empty BeginInit and EndInit, so no pane can be added.
    /// </summary>
    public class CustomTaskPaneCollection : Component, ISupportInitialize
    {
        public void BeginInit() { }
        public void EndInit() { }
    }

    public class SmartTagCollection : Component, ISupportInitialize
    {
        public void BeginInit() { }
        public void EndInit() { }
    }
}

namespace Microsoft.Office.Tools.Excel
{
    public class ApplicationFactory
    {
        readonly Ribbon.RibbonFactory ribbonFactory = new Ribbon.RibbonFactory();

        public Ribbon.RibbonFactory GetRibbonFactory() { return ribbonFactory; }

        public CustomTaskPaneCollection CreateCustomTaskPaneCollection(IServiceProvider serviceProvider, IContainer container, string primaryCookie, string identifier, object containerComponent)
        {
            return new CustomTaskPaneCollection();
        }

        public SmartTagCollection CreateSmartTagCollection(IServiceProvider serviceProvider, IContainer container, string primaryCookie, string identifier, object containerComponent)
        {
            return new SmartTagCollection();
        }
    }
}

namespace Microsoft.Office.Tools.Ribbon
{
    public enum RibbonControlIdType { Custom = 0, Office = 1 }

    public class RibbonControlId
    {
        public RibbonControlIdType ControlIdType { get; set; }
    }

    public class RibbonUIEventArgs : EventArgs { }

    public class RibbonControlEventArgs : EventArgs { }

    /// <summary>Makes the ribbon controls and keeps the ribbons made with it.</summary>
    public class RibbonFactory
    {
        public List<RibbonBase> Ribbons { get; } = new List<RibbonBase>();
        public RibbonTab CreateRibbonTab() { return new RibbonTab(); }
        public RibbonGroup CreateRibbonGroup() { return new RibbonGroup(); }
        public RibbonButton CreateRibbonButton() { return new RibbonButton(); }
        public RibbonLabel CreateRibbonLabel() { return new RibbonLabel(); }
    }

    public class RibbonBase : Component
    {
        public RibbonBase(RibbonFactory factory)
        {
            Factory = factory;
            factory.Ribbons.Add(this);
        }

        public event EventHandler<RibbonUIEventArgs> Load;
        public RibbonFactory Factory { get; }
        public List<RibbonTab> Tabs { get; } = new List<RibbonTab>();
        public string Name { get; set; }
        public string RibbonType { get; set; }

        public void OnLoad() { if (Load != null) Load(this, new RibbonUIEventArgs()); }
    }

    public class RibbonCollectionBase
    {
        readonly RibbonFactory factory;

        public RibbonCollectionBase(RibbonFactory factory) { this.factory = factory; }

        protected T GetRibbon<T>() where T : RibbonBase { return factory.Ribbons.OfType<T>().FirstOrDefault(); }
    }

    public class RibbonComponent : Component
    {
        string label;
        bool visible = true;

        /// <summary>Raised when Label or Visible changes, so that the host shows it.</summary>
        public event EventHandler Changed;
        public string Name { get; set; }
        public string Label { get { return label; } set { label = value; OnChanged(); } }
        public bool Visible { get { return visible; } set { visible = value; OnChanged(); } }

        protected void OnChanged() { if (Changed != null) Changed(this, EventArgs.Empty); }

        public void SuspendLayout() { }
        public void ResumeLayout(bool performLayout) { }
        public void PerformLayout() { }
    }

    public class RibbonTab : RibbonComponent
    {
        public RibbonControlId ControlId { get; } = new RibbonControlId();
        public List<RibbonGroup> Groups { get; } = new List<RibbonGroup>();
    }

    public class RibbonGroup : RibbonComponent
    {
        public List<RibbonComponent> Items { get; } = new List<RibbonComponent>();
    }

    public class RibbonLabel : RibbonComponent { }

    public class RibbonButton : RibbonComponent
    {
        public event EventHandler<RibbonControlEventArgs> Click;
        public Image Image { get; set; }
        public Core.RibbonControlSize ControlSize { get; set; }
        public bool ShowImage { get; set; }

        /// <summary>What a click on the button in the host's window does.</summary>
        public void PerformClick() { if (Click != null) Click(this, new RibbonControlEventArgs()); }
    }
}
