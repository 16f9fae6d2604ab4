using System;
using System.Windows.Forms;

namespace CydaRioWin
{
    /// <summary>
    /// A text box for a keyboard shortcut. A key pressed in it is stored as Key (the KeyCode) and
    /// KeyModifiers (Shift, Control, Alt as Keys flags), the way Form_Start compares them with
    /// KeyEventArgs.KeyCode and KeyEventArgs.Modifiers; Backspace alone clears both. The user's key
    /// raises TextChanged once both are stored. Setting Key or KeyModifiers from code only updates
    /// the text shown, without TextChanged; Aktualizuj shows the pair as text.
    /// </summary>
    public class Util_KeyCtrl : TextBox
    {
        public event EventHandler KeyChanged;
        public event EventHandler KeyModifiersChanged;

        private int m_Key;
        private int m_KeyModifiers;
        private bool m_Cicho;

        public Util_KeyCtrl()
        {
            ShortcutsEnabled = false;
        }

        public int Key
        {
            get { return m_Key; }
            set
            {
                if (m_Key == value) return;
                m_Key = value;
                PokazCicho();
                if (KeyChanged != null) KeyChanged(this, EventArgs.Empty);
            }
        }

        public int KeyModifiers
        {
            get { return m_KeyModifiers; }
            set
            {
                if (m_KeyModifiers == value) return;
                m_KeyModifiers = value;
                PokazCicho();
                if (KeyModifiersChanged != null) KeyModifiersChanged(this, EventArgs.Empty);
            }
        }

        public void Aktualizuj()
        {
            Text = Opis();
        }

        private string Opis()
        {
            if (m_Key == 0 && m_KeyModifiers == 0) return "";
            return new KeysConverter().ConvertToString((Keys)(m_Key | m_KeyModifiers));
        }

        private void PokazCicho()
        {
            m_Cicho = true;
            try { Text = Opis(); }
            finally { m_Cicho = false; }
        }

        protected override void OnTextChanged(EventArgs e)
        {
            if (!m_Cicho) base.OnTextChanged(e);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            e.Handled = true;
            e.SuppressKeyPress = true;
            Keys kod = e.KeyCode;
            // A modifier alone is not a shortcut: wait for the key that goes with it.
            if (kod == Keys.ShiftKey || kod == Keys.ControlKey || kod == Keys.Menu) return;
            int key = (int)kod, mod = (int)e.Modifiers;
            if (kod == Keys.Back && e.Modifiers == Keys.None) key = 0;
            bool keyZmiana = key != m_Key, modZmiana = mod != m_KeyModifiers;
            m_Key = key;
            m_KeyModifiers = mod;
            Aktualizuj();
            if (keyZmiana && KeyChanged != null) KeyChanged(this, EventArgs.Empty);
            if (modZmiana && KeyModifiersChanged != null) KeyModifiersChanged(this, EventArgs.Empty);
        }

        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            e.Handled = true;
        }
    }
}
