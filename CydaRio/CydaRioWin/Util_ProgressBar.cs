using System;
using System.Drawing;
using System.Windows.Forms;

namespace CydaRioWin
{
    /// <summary>
    /// A bar filled in DrawingColor over BackColor for Value between Minimum and Maximum. The text
    /// in ForeColor is Prefix, followed by the percentage unless PercentageMode is None.
    /// </summary>
    public class Util_ProgressBar : Control
    {
        public enum PercentageDrawingMode
        {
            None,
            cmOnBackColor
        }

        private int m_Value;
        private int m_Minimum;
        private int m_Maximum = 100;
        private Color m_DrawingColor = Color.Green;
        private string m_Prefix = "";
        private PercentageDrawingMode m_PercentageMode = PercentageDrawingMode.cmOnBackColor;

        public Util_ProgressBar()
        {
            SetStyle(ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw, true);
        }

        protected override Size DefaultSize
        {
            get { return new Size(100, 16); }
        }

        public int Value { get { return m_Value; } set { m_Value = value; Invalidate(); } }
        public int Minimum { get { return m_Minimum; } set { m_Minimum = value; Invalidate(); } }
        public int Maximum { get { return m_Maximum; } set { m_Maximum = value; Invalidate(); } }
        public int Step { get; set; }
        public Color DrawingColor { get { return m_DrawingColor; } set { m_DrawingColor = value; Invalidate(); } }
        public string Prefix { get { return m_Prefix; } set { m_Prefix = value ?? ""; Invalidate(); } }
        public PercentageDrawingMode PercentageMode { get { return m_PercentageMode; } set { m_PercentageMode = value; Invalidate(); } }

        protected override void OnPaint(PaintEventArgs e)
        {
            Graphics g = e.Graphics;
            Rectangle r = ClientRectangle;
            g.Clear(BackColor);
            double czesc = m_Maximum > m_Minimum ? (double)(m_Value - m_Minimum) / (m_Maximum - m_Minimum) : 0;
            czesc = Math.Max(0, Math.Min(1, czesc));
            using (SolidBrush b = new SolidBrush(m_DrawingColor))
            {
                g.FillRectangle(b, 0, 0, (int)Math.Round(r.Width * czesc), r.Height);
            }
            ControlPaint.DrawBorder(g, r, SystemColors.ControlDark, ButtonBorderStyle.Solid);
            string tekst = m_Prefix;
            if (m_PercentageMode != PercentageDrawingMode.None) tekst += ((int)Math.Round(czesc * 100)).ToString() + "%";
            if (tekst.Length > 0)
            {
                TextRenderer.DrawText(g, tekst, Font, r, ForeColor, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter | TextFormatFlags.SingleLine);
            }
        }
    }
}
