using System.ComponentModel;
using System.Windows.Forms;

namespace MilaBex.Controls.Universal
{
    /// <summary>
    /// The title bar label of a screen or dialog.
    /// </summary>
    public class ScreenTitle : LocalisedLabel
    {
        public ScreenTitle(IContainer container)
        {
            container.Add(this);
        }
    }
}
