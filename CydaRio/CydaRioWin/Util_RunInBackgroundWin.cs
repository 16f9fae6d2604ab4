using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace CydaRioWin
{
    /// <summary>
    /// A modal progress window over a BackgroundWorker. Show2 starts the work when the window is
    /// shown, shows the percent and text the work reports through ReportProgress, closes itself
    /// when the work ends and returns whether it ended without an exception.
    /// </summary>
    public class Util_RunInBackgroundWin : Form
    {
        public delegate void RunInBackgroundWork(BackgroundWorker sender, DoWorkEventArgs e);

        private readonly BackgroundWorker m_Worker = new BackgroundWorker();
        private readonly Label m_Label = new Label();
        private readonly ProgressBar m_ProgressBar = new ProgressBar();
        private RunInBackgroundWork m_Work;
        private object m_Argument;
        private bool m_Sukces;
        private bool m_PokazBlad;

        public Util_RunInBackgroundWin()
        {
            FormBorderStyle = FormBorderStyle.FixedDialog;
            ControlBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(360, 70);
            m_Label.SetBounds(10, 10, 340, 20);
            m_ProgressBar.SetBounds(10, 35, 340, 20);
            Controls.Add(m_Label);
            Controls.Add(m_ProgressBar);
            m_Worker.WorkerReportsProgress = true;
            m_Worker.DoWork += (s, e) => m_Work(m_Worker, e);
            m_Worker.ProgressChanged += Worker_ProgressChanged;
            m_Worker.RunWorkerCompleted += Worker_RunWorkerCompleted;
        }

        /// <summary>
        /// Runs work(worker, e) with e.Argument = argument behind this window, modal to parent.
        /// Returns False if the work threw; with pokazBlad its message is then shown as well.
        /// </summary>
        public bool Show2(IWin32Window parent, RunInBackgroundWork work, string caption, object argument, bool pokazBlad)
        {
            m_Work = work;
            m_Argument = argument;
            m_PokazBlad = pokazBlad;
            Text = caption;
            m_Label.Text = caption;
            ShowDialog(parent);
            Dispose();
            return m_Sukces;
        }

        protected override void OnShown(EventArgs e)
        {
            base.OnShown(e);
            m_Worker.RunWorkerAsync(m_Argument);
        }

        private void Worker_ProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            m_ProgressBar.Value = Math.Max(0, Math.Min(100, e.ProgressPercentage));
            if (e.UserState is string) m_Label.Text = (string)e.UserState;
        }

        private void Worker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            m_Sukces = e.Error == null;
            if (e.Error != null && m_PokazBlad) MessageBox.Show(this, e.Error.Message, Text);
            Close();
        }
    }
}
