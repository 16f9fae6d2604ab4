using System;
using System.Text;
using System.Windows.Forms;

namespace CydaRioWin
{
    /// <summary>
    /// A file name box with a browse button that opens a SaveFileDialog (myIsSaveFileName) or an
    /// OpenFileDialog filtered by myFileTypes. myFileNameChanged is raised when the name is set,
    /// picked, or typed and the box is left.
    /// </summary>
    public class Util_FileNameCtrl : UserControl
    {
        public class myFileType
        {
            public string Description;
            public string Pattern;

            public myFileType(string description, string pattern)
            {
                Description = description;
                Pattern = pattern;
            }
        }

        public static string myGetAllFilesFilter
        {
            get { return "All files (*.*)|*.*"; }
        }

        public event EventHandler myFileNameChanged;

        private readonly TextBox m_TextBox = new TextBox();
        private readonly Button m_Button = new Button();
        private string m_FileName = "";

        public Util_FileNameCtrl()
        {
            m_Button.Text = "...";
            m_Button.Width = 30;
            m_Button.Dock = DockStyle.Right;
            m_TextBox.Dock = DockStyle.Fill;
            Controls.Add(m_TextBox);
            Controls.Add(m_Button);
            Height = m_TextBox.Height;
            m_Button.Click += Button_Click;
            m_TextBox.Leave += (s, e) => myFileName = m_TextBox.Text;
        }

        public string myDefExt { get; set; }
        public myFileType[] myFileTypes { get; set; }
        public bool myIsSaveFileName { get; set; }

        public string myFileName
        {
            get { return m_FileName; }
            set
            {
                value = value ?? "";
                m_TextBox.Text = value;
                if (m_FileName == value) return;
                m_FileName = value;
                if (myFileNameChanged != null) myFileNameChanged(this, EventArgs.Empty);
            }
        }

        private void Button_Click(object sender, EventArgs e)
        {
            using (FileDialog dlg = myIsSaveFileName ? (FileDialog)new SaveFileDialog() : new OpenFileDialog())
            {
                StringBuilder filtr = new StringBuilder();
                if (myFileTypes != null)
                {
                    foreach (myFileType t in myFileTypes) filtr.Append(t.Description + " (" + t.Pattern + ")|" + t.Pattern + "|");
                }
                dlg.Filter = filtr.Append(myGetAllFilesFilter).ToString();
                dlg.DefaultExt = (myDefExt ?? "").TrimStart('.');
                dlg.AddExtension = true;
                dlg.FileName = m_FileName;
                if (dlg.ShowDialog(FindForm()) == DialogResult.OK) myFileName = dlg.FileName;
            }
        }
    }
}
