using System.Windows.Forms;

namespace MilaBex.Controls.Universal
{
    public class LocalisedButton : Button
    {
    }
}
