using System;
using System.Drawing;
using System.Windows.Forms;

namespace CydaRioWin
{
    /// <summary>
    /// A line chart of Wartosci(0..MaxX) on a scale from 0 to WartoscMax, with a grid every KrokX
    /// points and every KrokY of value (0 = no grid). While BlokujRysowanie is set nothing is drawn;
    /// clearing it raises WartoscMax to the largest value if needed and redraws. Moving the mouse
    /// over the chart reports the point under it.
    /// </summary>
    public class Util_WykresCtrl : Control
    {
        public delegate void WartoscMaxZmienionoHandler(object caller);
        public delegate void PokazWartoscMyszkaHandler(object sender, int x, double y);

        public event WartoscMaxZmienionoHandler OnWartoscMaxZmieniono;
        public event PokazWartoscMyszkaHandler OnPokazWartoscMyszka;

        private const int Margines = 30;
        private double[] m_Wartosci = new double[1];
        private double m_WartoscMax = 1;
        private bool m_BlokujRysowanie;
        private int m_KrokX;
        private int m_KrokY;
        private int m_MyszkaX = -1;

        public Util_WykresCtrl()
        {
            SetStyle(ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw, true);
            BackColor = Color.White;
        }

        protected override Size DefaultSize
        {
            get { return new Size(300, 200); }
        }

        public bool BlokujRysowanie
        {
            get { return m_BlokujRysowanie; }
            set
            {
                m_BlokujRysowanie = value;
                if (value) return;
                double max = 0;
                foreach (double w in m_Wartosci) max = Math.Max(max, w);
                if (max > m_WartoscMax) WartoscMax = max;
                Invalidate();
            }
        }

        /// <summary>Index of the last point; Wartosci holds MaxX + 1 values.</summary>
        public int MaxX
        {
            get { return m_Wartosci.Length - 1; }
            set
            {
                if (value + 1 != m_Wartosci.Length) Array.Resize(ref m_Wartosci, value + 1);
                Invalidate();
            }
        }

        public int KrokX { get { return m_KrokX; } set { m_KrokX = value; Invalidate(); } }
        public int KrokY { get { return m_KrokY; } set { m_KrokY = value; Invalidate(); } }

        public double WartoscMax
        {
            get { return m_WartoscMax; }
            set
            {
                if (m_WartoscMax == value) return;
                m_WartoscMax = value;
                Invalidate();
                if (OnWartoscMaxZmieniono != null) OnWartoscMaxZmieniono(this);
            }
        }

        /// <summary>The values themselves: Wartosci(i) = v sets point i.</summary>
        public double[] Wartosci
        {
            get { return m_Wartosci; }
        }

        private Rectangle Obszar()
        {
            return new Rectangle(Margines, 5, Math.Max(1, ClientSize.Width - Margines - 5), Math.Max(1, ClientSize.Height - Margines));
        }

        private PointF Punkt(Rectangle o, int i, double w)
        {
            float x = o.Left + (MaxX > 0 ? (float)o.Width * i / MaxX : 0);
            float y = o.Bottom - (m_WartoscMax > 0 ? (float)(o.Height * Math.Min(w, m_WartoscMax) / m_WartoscMax) : 0);
            return new PointF(x, y);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            Graphics g = e.Graphics;
            g.Clear(BackColor);
            if (m_BlokujRysowanie) return;
            Rectangle o = Obszar();
            using (Pen siatka = new Pen(Color.LightGray))
            using (Brush tekst = new SolidBrush(ForeColor))
            {
                if (m_KrokX > 0)
                {
                    for (int i = 0; i <= MaxX; i += m_KrokX)
                    {
                        PointF p = Punkt(o, i, 0);
                        g.DrawLine(siatka, p.X, o.Top, p.X, o.Bottom);
                        g.DrawString(i.ToString(), Font, tekst, p.X - 6, o.Bottom + 2);
                    }
                }
                if (m_KrokY > 0)
                {
                    for (double w = 0; w <= m_WartoscMax; w += m_KrokY)
                    {
                        PointF p = Punkt(o, 0, w);
                        g.DrawLine(siatka, o.Left, p.Y, o.Right, p.Y);
                        g.DrawString(w.ToString("0"), Font, tekst, 0, p.Y - 7);
                    }
                }
            }
            g.DrawRectangle(Pens.Gray, o);
            if (MaxX > 0)
            {
                PointF[] punkty = new PointF[MaxX + 1];
                for (int i = 0; i <= MaxX; i++) punkty[i] = Punkt(o, i, m_Wartosci[i]);
                using (Pen linia = new Pen(Color.Blue, 2)) g.DrawLines(linia, punkty);
            }
            if (m_MyszkaX >= 0 && m_MyszkaX <= MaxX)
            {
                PointF p = Punkt(o, m_MyszkaX, m_Wartosci[m_MyszkaX]);
                g.DrawLine(Pens.Red, p.X, o.Top, p.X, o.Bottom);
                g.FillEllipse(Brushes.Red, p.X - 3, p.Y - 3, 6, 6);
            }
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            Rectangle o = Obszar();
            int x = MaxX > 0 ? (int)Math.Round((double)(e.X - o.Left) * MaxX / o.Width) : 0;
            x = Math.Max(0, Math.Min(MaxX, x));
            if (x == m_MyszkaX) return;
            m_MyszkaX = x;
            Invalidate();
            if (OnPokazWartoscMyszka != null) OnPokazWartoscMyszka(this, x, m_Wartosci[x]);
        }
    }
}
