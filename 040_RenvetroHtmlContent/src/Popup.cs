/*
 * Opens a tool window outside the taskbar at the pointer, in tooltip colors, and fits its height
 * to an HtmlView docked at its top whose HTML is PopupText.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Renvetro.HtmlContent
{
    /// <summary>
    /// A small window at the mouse pointer showing PopupText; it closes when it loses focus.
    /// </summary>
    public class Popup : Form
    {
        private readonly HtmlView View = new HtmlView();

        public Popup()
        {
            FormBorderStyle = FormBorderStyle.FixedToolWindow;
            ShowInTaskbar = false;
            // Manual placement lets the Location below take effect instead of a default position.
            StartPosition = FormStartPosition.Manual;
            Location = Cursor.Position;
            BackColor = SystemColors.Info;
            ForeColor = SystemColors.InfoText;
            ClientSize = new Size(300, 40);
            View.Padding = new Padding(6);
            View.Dock = DockStyle.Top;
            // Only the height tracks the view; the width stays at 300.
            View.HeightChanged += (sender, e) => ClientSize = new Size(ClientSize.Width, View.Height);
            Controls.Add(View);
        }

        public String PopupText
        {
            get { return View.Html; }
            set { View.Html = value; }
        }

        protected override void OnDeactivate(EventArgs e)
        {
            base.OnDeactivate(e);
            Close();
        }
    }
}
