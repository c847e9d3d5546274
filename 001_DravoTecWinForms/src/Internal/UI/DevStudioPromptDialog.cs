/*
 * Modal prompt with four message lines and two options, showing the chart or asking for more
 * information. The OK button stays disabled until either option is clicked. Pressing OK records in
 * MoreInfoSelected whether the more-information option is checked, sets the dialog result to OK
 * and closes.
 */
using System;
using System.Globalization;
using System.Resources;
using System.Windows.Forms;

using DravoTec.WinForms;

namespace DravoTec.WinForms.Internal.UI
{
    internal sealed class DevStudioPromptDialog : Form
    {
        private RadioButton rbShowChart;
        private RadioButton rbMoreInfo;
        private Button btnOK;
        /// <summary>
        /// Read by the caller after the dialog returns OK.
        /// </summary>
        public bool MoreInfoSelected;

        public DevStudioPromptDialog(Chart chart)
        {
            // Texts and layout come from the "UI.DevStudioPrompt" resource set and are applied to
            // the form and to each control.
            ResourceSet rsPrompt = chart.GetResourceSet("UI.DevStudioPrompt", typeof(ResourceSetOptimized));
            ResourceLookup rtTable = new ResourceLookup(rsPrompt, typeof(DevStudioPromptDialog));
            ControlFactory.ApplyResources(rtTable, this);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;

            SuspendLayout();

            // The message labels use the keys lbMsg1 to lbMsg4.
            for (int i = 1; i <= 4; i++)
                Controls.Add(ControlFactory.CreateLabel(rtTable, string.Format(CultureInfo.InvariantCulture, "lbMsg{0}", i)));

            rbShowChart = ControlFactory.CreateRadioButton(rtTable, "rbShowChart");
            rbMoreInfo = ControlFactory.CreateRadioButton(rtTable, "rbMoreInfo");
            btnOK = ControlFactory.CreateButton(rtTable, "");
            btnOK.Enabled = false;

            EventHandler optionClick = new EventHandler(Option_Click);
            rbShowChart.Click += optionClick;
            rbMoreInfo.Click += optionClick;
            btnOK.Click += new EventHandler(btnOK_Click);

            Controls.AddRange(new Control[] { rbShowChart, rbMoreInfo, btnOK });

            ResumeLayout();
        }

        private void Option_Click(object sender, EventArgs e)
        {
            btnOK.Enabled = true;
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            MoreInfoSelected = rbMoreInfo.Checked;
            DialogResult = DialogResult.OK;
            Close();
        }
    }
}
