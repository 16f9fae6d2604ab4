using System;
using System.Windows.Forms;

namespace CydaRioWin
{
    /// <summary>
    /// A RadioButton bound by Checked: the option the user turns on is written to the data at once,
    /// not only when the focus leaves it.
    /// </summary>
    public class OurRadioButton : RadioButton
    {
        protected override void OnClick(EventArgs e)
        {
            base.OnClick(e);
            if (!Checked) return;
            foreach (Binding b in DataBindings)
            {
                if (b.PropertyName == "Checked") b.WriteValue();
            }
        }
    }
}
