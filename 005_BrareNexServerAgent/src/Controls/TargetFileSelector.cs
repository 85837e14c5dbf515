using System;
using System.ComponentModel;
using System.Windows.Forms;
using DevComponents.DotNetBar.Controls;

namespace BrareNex.ServerAgent.Controls
{
    /// <summary>
    /// A filename box with a browse button. The text may hold date tags such as [yyyy], so it is
    /// taken as typed; the button opens a Save or Open dialog, per PromptType, with Filter.
    /// </summary>
    public class TargetFileSelector : UserControl
    {
        public enum DialogTypeEnum { Save, Open }

        private readonly TextBoxX txtFilename = new TextBoxX();
        private readonly Button btnBrowse = new Button();

        public TargetFileSelector()
        {
            btnBrowse.Text = "...";
            btnBrowse.Width = 26;
            btnBrowse.Dock = DockStyle.Right;
            btnBrowse.Click += btnBrowse_Click;
            txtFilename.Dock = DockStyle.Fill;
            Controls.Add(txtFilename);
            Controls.Add(btnBrowse);
            Height = 20;
        }

        [DefaultValue("")]
        public string Filename { get => txtFilename.Text; set => txtFilename.Text = value ?? ""; }

        [DefaultValue("All Files|*.*")]
        public string Filter { get; set; } = "All Files|*.*";

        [DefaultValue(DialogTypeEnum.Save)]
        public DialogTypeEnum PromptType { get; set; } = DialogTypeEnum.Save;

        [DefaultValue("")]
        public string ShowWatermarkText { get => txtFilename.WatermarkText; set => txtFilename.WatermarkText = value; }

        private void btnBrowse_Click(object sender, EventArgs e)
        {
            FileDialog fd = PromptType == DialogTypeEnum.Open ? (FileDialog)new OpenFileDialog() : new SaveFileDialog();
            fd.Filter = Filter;
            fd.FileName = Filename;
            if (fd.ShowDialog(this) == DialogResult.OK)
                Filename = fd.FileName;
        }
    }
}
