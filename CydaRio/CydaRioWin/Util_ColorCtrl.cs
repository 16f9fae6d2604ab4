using System;
using System.Drawing;
using System.Windows.Forms;

namespace CydaRioWin
{
    /// <summary>
    /// A button that shows its colour as its background. A click opens a ColorDialog; every change
    /// of Color (picked or set) raises ColorChangedEvent and ColorChanged (the latter for bindings).
    /// </summary>
    public class Util_ColorCtrl : Button
    {
        public event EventHandler ColorChangedEvent;
        public event EventHandler ColorChanged;

        private Color m_Color;
        public Color Color
        {
            get { return m_Color; }
            set
            {
                if (m_Color == value) return;
                m_Color = value;
                BackColor = value;
                if (ColorChangedEvent != null) ColorChangedEvent(this, EventArgs.Empty);
                if (ColorChanged != null) ColorChanged(this, EventArgs.Empty);
            }
        }

        protected override void OnClick(EventArgs e)
        {
            base.OnClick(e);
            using (ColorDialog dlg = new ColorDialog())
            {
                dlg.Color = m_Color;
                if (dlg.ShowDialog(FindForm()) == DialogResult.OK) Color = dlg.Color;
            }
        }
    }
}
