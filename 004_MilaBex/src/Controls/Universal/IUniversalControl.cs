/*
 * Interface for controls that are given an Image and told when they are enabled or disabled.
 */
using System.Drawing;

namespace MilaBex.Controls.Universal
{
    public interface IUniversalControl
    {
        void SetImage(Image universal);

        void UniversalEnabled();
        void UniversalDisabled();
    }
}
