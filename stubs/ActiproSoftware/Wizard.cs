// Stand-in for the wizard control of the outside UI library (namespace ActiproSoftware.Wizard),
// which can't be had here: only the types and members the camera calibration wizard uses. The
// pages stand where the designer puts them, one shown at a time, with a header for interior pages
// and Back, Next, Finish and Cancel buttons below. Back and Next move one page along the page list
// from the page shown when the button is pressed, unless a handler sets e.Cancel.
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace ActiproSoftware.Wizard
{
    // The classic look is the only one this stand-in draws.
    public class WindowsClassicWizardRenderer { }

    public class WizardPageCancelEventArgs : CancelEventArgs { }

    public class WizardPage : Panel
    {
        public string PageCaption { get; set; } = "";
        public string PageDescription { get; set; } = "";
        public string PageTitleBarText { get; set; } = "";
        public bool HelpButtonVisible { get; set; } = true;
        public bool CancelButtonVisible { get; set; } = true;
        public bool IsInteriorPage { get; set; } = true;
    }

    public class WizardWelcomePage : WizardPage
    {
        public WizardWelcomePage() { IsInteriorPage = false; }
    }

    public class WizardPageCollection : Collection<WizardPage>
    {
        readonly Wizard owner;
        internal WizardPageCollection(Wizard owner) { this.owner = owner; }

        public void AddRange(WizardPage[] pages)
        {
            foreach (var p in pages) Add(p);
        }

        protected override void InsertItem(int index, WizardPage page)
        {
            base.InsertItem(index, page);
            owner.Attach(page);
        }
    }

    public class Wizard : Control, ISupportInitialize
    {
        readonly Button back = new Button { Text = "< Back" }, next = new Button { Text = "Next >" },
            finish = new Button { Text = "Finish" }, cancel = new Button { Text = "Cancel" };
        WizardPage selected;

        public Wizard()
        {
            Pages = new WizardPageCollection(this);
            SetStyle(ControlStyles.ResizeRedraw, true);
            back.Click += (s, e) => Step(-1, BackButtonClick);
            next.Click += (s, e) => Step(1, NextButtonClick);
            finish.Click += (s, e) => FinishButtonClick?.Invoke(this, EventArgs.Empty);
            cancel.Click += (s, e) => CancelButtonClick?.Invoke(this, EventArgs.Empty);
            Controls.AddRange(new Control[] { back, next, finish, cancel });
        }

        public event EventHandler<WizardPageCancelEventArgs> BackButtonClick;
        public event EventHandler<WizardPageCancelEventArgs> NextButtonClick;
        public event EventHandler FinishButtonClick;
        public event EventHandler CancelButtonClick;
        public event EventHandler SelectionChanged;

        public WizardPageCollection Pages { get; }
        public WindowsClassicWizardRenderer Renderer { get; set; }

        public WizardPage SelectedPage
        {
            get => selected;
            set
            {
                ShowPage(value);
                SelectionChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        public void BeginInit() { }
        public void EndInit() { }

        internal void Attach(WizardPage page)
        {
            page.Visible = false;
            Controls.Add(page);
            ShowPage(selected ?? page);
        }

        void ShowPage(WizardPage page)
        {
            if (selected != null) selected.Visible = false;
            selected = page;
            page.Visible = true;
            int i = Pages.IndexOf(page);
            back.Enabled = i > 0;
            next.Enabled = i < Pages.Count - 1;
            finish.Enabled = i == Pages.Count - 1;
            cancel.Visible = page.CancelButtonVisible;
            Invalidate();
        }

        void Step(int by, EventHandler<WizardPageCancelEventArgs> handler)
        {
            int i = Pages.IndexOf(selected) + by;
            var e = new WizardPageCancelEventArgs();
            handler?.Invoke(this, e);
            if (!e.Cancel && i >= 0 && i < Pages.Count) SelectedPage = Pages[i];
        }

        protected override void OnLayout(LayoutEventArgs e)
        {
            base.OnLayout(e);
            int x = ClientSize.Width - 8;
            foreach (var b in new[] { cancel, finish, next, back })
            {
                x -= 80;
                b.SetBounds(x, ClientSize.Height - 31, 75, 23);
            }
        }

        // The header of an interior page and the line above the buttons.
        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            var g = e.Graphics;
            if (selected != null && selected.IsInteriorPage)
            {
                g.FillRectangle(SystemBrushes.Window, 0, 0, Width, 64);
                g.DrawLine(SystemPens.ControlDark, 0, 64, Width, 64);
                using (var bold = new Font(Font, FontStyle.Bold))
                    g.DrawString(selected.PageCaption, bold, SystemBrushes.WindowText, 16, 12);
                g.DrawString(selected.PageDescription, Font, SystemBrushes.WindowText, new RectangleF(32, 30, Width - 48, 32));
            }
            g.DrawLine(SystemPens.ControlDark, 0, Height - 39, Width, Height - 39);
        }
    }
}
