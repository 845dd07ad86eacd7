// Stand-in for the docking-window control of the outside UI library (namespace
// ActiproSoftware.DockableWindow), which can't be had here: only the types and members the main
// form uses. DWManager is a real container: tool windows stand in tabbed groups docked on the four
// sides of a tabbed document area, each hosting the control it is given. A layout file holds one
// line per tool window: key, title, side, size and visibility, tab-separated, after a header line.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Windows.Forms;

namespace ActiproSoftware.DockableWindow
{
    public enum DWDocumentZone { Center }

    public class DWGetChildEventArgs : EventArgs
    {
        public DWGetChildEventArgs(string key) { Key = key; }
        public string Key { get; }
        public Control Control { get; set; }
    }

    public class DWToolWindowEventArgs : EventArgs
    {
        public DWToolWindowEventArgs(DWToolWindow toolWindow) { ToolWindow = toolWindow; }
        public DWToolWindow ToolWindow { get; }
    }

    public class DWDocumentWindowEventArgs : EventArgs { }

    public class DWToolWindowCollection : Collection<DWToolWindow>
    {
        public int IndexOf(string key)
        {
            for (int i = 0; i < Count; i++)
                if (this[i].Key == key) return i;
            return -1;
        }
    }

    public class DWToolWindow
    {
        readonly DWManager manager;
        internal readonly TabPage Page;
        internal DockStyle Side = DockStyle.Right;

        internal DWToolWindow(DWManager manager, string key, string text, int imageIndex, Control child)
        {
            this.manager = manager;
            Key = key;
            Page = new TabPage(text) { ImageIndex = imageIndex, Tag = this };
            if (child != null)
            {
                child.Dock = DockStyle.Fill;
                Page.Controls.Add(child);
            }
        }

        public string Key { get; }
        // Open in its group, whether or not its tab is in front.
        public bool Active => Page.Parent != null;
        public void Activate() => manager.Place(this, Side, true, true);
        public void Hide() => manager.Place(this, Side, false, false);
    }

    public class DWDocumentWindow
    {
        readonly TabControl area;
        internal readonly TabPage Page;

        internal DWDocumentWindow(TabControl area, string key, string text, int imageIndex, Control child)
        {
            this.area = area;
            Key = key;
            Child = child;
            Page = new TabPage(text) { ImageIndex = imageIndex, Tag = this };
            child.Dock = DockStyle.Fill;
            Page.Controls.Add(child);
        }

        public string Key { get; set; }
        public Control Child { get; }
        public string Text { get => Page.Text; set => Page.Text = value; }
        public void Activate() => area.SelectedTab = Page;
    }

    public class DWManager : UserControl
    {
        const string Header = "DWManager layout 1";

        class Group
        {
            public Panel Panel;
            public Splitter Splitter;
            public TabControl Tabs;
            public Label Title;
            public DWToolWindow Shown;
        }

        readonly Dictionary<DockStyle, Group> groups = new Dictionary<DockStyle, Group>();
        readonly TabControl documents = new TabControl { Dock = DockStyle.Fill };
        ImageList imageList;

        public DWManager()
        {
            var docArea = new Panel { Dock = DockStyle.Fill };
            docArea.Controls.Add(documents);
            docArea.Controls.Add(Bar(null, (s, e) => CloseDocument()));
            Controls.Add(docArea);
            foreach (var side in new[] { DockStyle.Right, DockStyle.Left, DockStyle.Bottom, DockStyle.Top })
            {
                var g = new Group { Title = new Label { Dock = DockStyle.Fill, TextAlign = System.Drawing.ContentAlignment.MiddleLeft } };
                g.Tabs = new TabControl { Dock = DockStyle.Fill };
                g.Tabs.SelectedIndexChanged += (s, e) => Update(g);
                g.Panel = new Panel { Dock = side, Visible = false, Width = 250, Height = 200 };
                g.Panel.Controls.Add(g.Tabs);
                g.Panel.Controls.Add(Bar(g.Title, (s, e) => CloseToolWindow(g.Shown)));
                g.Splitter = new Splitter { Dock = side, Visible = false };
                // The header's menu moves the shown window to another side.
                g.Title.ContextMenu = new ContextMenu(new[] { DockStyle.Left, DockStyle.Right, DockStyle.Top, DockStyle.Bottom }
                    .Select(to => new MenuItem("Dock " + to, (s, e) => DockTo(g.Shown, to))).ToArray());
                Controls.Add(g.Splitter);
                Controls.Add(g.Panel);
                groups[side] = g;
            }
        }

        // A header strip: a title (for tool windows) and a close button.
        static Panel Bar(Label title, EventHandler close)
        {
            var bar = new Panel { Dock = DockStyle.Top, Height = 20 };
            var button = new Label { Text = "x", Dock = DockStyle.Right, Width = 20, TextAlign = System.Drawing.ContentAlignment.MiddleCenter, BorderStyle = BorderStyle.FixedSingle };
            button.Click += close;
            if (title != null) bar.Controls.Add(title);
            bar.Controls.Add(button);
            return bar;
        }

        public event EventHandler<DWGetChildEventArgs> GetToolWindowChild;
        public event EventHandler LayoutLoaded;
        public event EventHandler<DWToolWindowEventArgs> ToolWindowActivated;
        public event EventHandler<DWToolWindowEventArgs> ToolWindowDeactivated;
        public event EventHandler<DWToolWindowEventArgs> ToolWindowDocumentAreaStateChange;
        public event CancelEventHandler DocumentContainerCloseButtonClicked;
        public event EventHandler<DWDocumentWindowEventArgs> DocumentWindowClosing;

        public ImageList ImageList
        {
            get => imageList;
            set
            {
                imageList = value;
                documents.ImageList = value;
                foreach (var g in groups.Values) g.Tabs.ImageList = value;
            }
        }

        public DWToolWindowCollection ToolWindows { get; } = new DWToolWindowCollection();
        public List<DWDocumentWindow> Documents { get; } = new List<DWDocumentWindow>();
        public DWDocumentWindow ActiveDocument => documents.SelectedTab?.Tag as DWDocumentWindow;

        public DWToolWindow CreateToolWindow(string key, string text, int imageIndex, Control child)
        {
            var w = new DWToolWindow(this, key, text, imageIndex, child);
            ToolWindows.Add(w);
            Place(w, w.Side, true, false);
            return w;
        }

        public DWDocumentWindow CreateDocumentWindow(string key, string text, int imageIndex, Control child)
        {
            var d = new DWDocumentWindow(documents, key, text, imageIndex, child);
            Documents.Add(d);
            documents.TabPages.Add(d.Page);
            return d;
        }

        public DWDocumentWindow CreateDocumentWindow(string key, string text, DWDocumentZone zone, Control child)
            => CreateDocumentWindow(key, text, -1, child);

        internal DWToolWindow ShownOn(DockStyle side) => groups[side].Shown;

        // Puts a window on a side, shown or not, and selects it if asked.
        internal void Place(DWToolWindow w, DockStyle side, bool show, bool select)
        {
            var from = w.Page.Parent as TabControl;
            if (from != null && (!show || side != w.Side)) from.TabPages.Remove(w.Page);
            Update(groups[w.Side]);
            w.Side = side;
            var g = groups[side];
            if (show && w.Page.Parent == null) g.Tabs.TabPages.Add(w.Page);
            if (select) g.Tabs.SelectedTab = w.Page;
            Update(g);
        }

        // The close button of a group: tells the window is leaving while it is still shown, then hides it.
        void CloseToolWindow(DWToolWindow w)
        {
            if (w == null) return;
            ToolWindowDocumentAreaStateChange?.Invoke(this, new DWToolWindowEventArgs(w));
            w.Hide();
        }

        void DockTo(DWToolWindow w, DockStyle side)
        {
            if (w != null) Place(w, side, true, true);
        }

        // Shows a group only while it has tabs, and tells which window went out of view and which came in.
        void Update(Group g)
        {
            bool any = g.Tabs.TabPages.Count > 0;
            g.Panel.Visible = g.Splitter.Visible = any;
            var now = any ? g.Tabs.SelectedTab?.Tag as DWToolWindow : null;
            if (!ToolWindows.Contains(now)) now = null;
            g.Title.Text = now?.Page.Text;
            if (now == g.Shown) return;
            var old = g.Shown;
            g.Shown = now;
            if (old != null) ToolWindowDeactivated?.Invoke(this, new DWToolWindowEventArgs(old));
            if (now != null) ToolWindowActivated?.Invoke(this, new DWToolWindowEventArgs(now));
        }

        void CloseDocument()
        {
            var d = ActiveDocument;
            if (d == null) return;
            var e = new CancelEventArgs();
            DocumentContainerCloseButtonClicked?.Invoke(this, e);
            if (e.Cancel) return;
            DocumentWindowClosing?.Invoke(this, new DWDocumentWindowEventArgs());
            Documents.Remove(d);
            documents.TabPages.Remove(d.Page);
            d.Page.Dispose();
        }

        public void SaveLayoutToFile(string file)
        {
            var lines = new List<string> { Header };
            // The selected window of each side comes last, so that a load selects it again.
            foreach (var w in ToolWindows.Cast<DWToolWindow>().OrderBy(t => ShownOn(t.Side) == t))
            {
                var panel = groups[w.Side].Panel;
                int size = w.Side == DockStyle.Left || w.Side == DockStyle.Right ? panel.Width : panel.Height;
                lines.Add(string.Join("\t", w.Key, w.Page.Text, w.Side, size, w.Page.Parent != null));
            }
            File.WriteAllLines(file, lines);
        }

        // Reads the whole file first, so a bad one throws before anything changes.
        public void LoadLayoutFromFile(string file)
        {
            var lines = File.ReadAllLines(file);
            if (lines.Length == 0 || lines[0] != Header) throw new FormatException(file + " is not a layout file.");
            var rows = new List<(string key, string text, DockStyle side, int size, bool shown)>();
            foreach (var line in lines.Skip(1).Where(l => l.Length > 0))
            {
                var f = line.Split('\t');
                if (f.Length != 5 || !Enum.TryParse(f[2], out DockStyle side) || !groups.ContainsKey(side)
                    || !int.TryParse(f[3], out int size) || !bool.TryParse(f[4], out bool shown))
                    throw new FormatException(file + ": bad layout line '" + line + "'.");
                rows.Add((f[0], f[1], side, size, shown));
            }
            foreach (var w in ToolWindows) w.Page.Controls.Clear();
            ToolWindows.Clear();
            foreach (var g in groups.Values)
            {
                g.Tabs.TabPages.Clear();
                Update(g);
            }
            foreach (var r in rows)
            {
                var e = new DWGetChildEventArgs(r.key);
                GetToolWindowChild?.Invoke(this, e);
                var w = new DWToolWindow(this, r.key, r.text, -1, e.Control);
                ToolWindows.Add(w);
                var panel = groups[r.side].Panel;
                if (r.side == DockStyle.Left || r.side == DockStyle.Right) panel.Width = r.size; else panel.Height = r.size;
                Place(w, r.side, r.shown, r.shown);
            }
            LayoutLoaded?.Invoke(this, EventArgs.Empty);
        }
    }
}
