/*
 * WinForms control tests. Each builds a control, drives it inside a using block on Ui.Host with
 * presses, text or repaints, then checks the resulting direction, size, font, pixels or layout
 * cells.
 */
using System;
using System.Drawing;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using MilaBex.Controls;
using Xunit;

namespace MilaBex.Tests
{
    public class ControlTests
    {
        /// <summary>
        /// Exposes the protected OnMouseDown, so a test can press at a point without real mouse
        /// input.
        /// </summary>
        private class PressableCompass : Compass
        {
            public void Press(int x, int y) => OnMouseDown(new MouseEventArgs(MouseButtons.Left, 1, x, y, 0));
        }

        [Fact]
        public void CompassTurnsToWherePressedAndParsesText()
        {
            var compass = new PressableCompass { Size = new Size(200, 200) };
            using (Ui.Host(compass))
            {
                // On a 200 by 200 compass the centre is (100, 100). A press at (190, 100) lies due
                // right and is expected as 90. A press at (10, 10) lies up and left and is
                // expected as 315.
                compass.Press(190, 100);
                Assert.Equal(90, compass.direction);
                compass.Press(10, 10);
                Assert.Equal(315, compass.direction);
                Assert.NotNull(compass.BackgroundImage);

                // Text also sets the direction. The test expects 45.7 to give 45, and text that is
                // not a number to give 0.
                compass.Text = "45.7";
                Assert.Equal(45, compass.direction);
                compass.Text = "north";
                Assert.Equal(0, compass.direction);
            }
        }

        [Fact]
        public void CustomDisabledLabelFitsItsWidthToTheText()
        {
            // The width starts at 20, far narrower than the caption, so the assertion holds only
            // if the disabled label widens itself to its text.
            var label = new CustomDisabledLabel { Text = "A rather long caption", Enabled = false, Width = 20 };
            using (Ui.Host(label))
            {
                label.Refresh();
                Ui.Pump();
                Size text = TextRenderer.MeasureText(label.Text, label.Font, label.ClientSize, TextFormatFlags.Default);
                Assert.Equal(text.Width + 3, label.Width);
            }
        }

        [Fact]
        public void ExpandoLabelScalesItsFontToFill()
        {
            var label = new ExpandoLabel { Size = new Size(240, 60), Font = new Font(FontFamily.GenericSansSerif, 8f) };
            using (Ui.Host(label))
            {
                // The font starts at 8 points and is expected to grow. The measured string must
                // still fit the 240 by 60 box, with one pixel of slack each way.
                label.Text = "12:00:00";
                Assert.True(label.Font.SizeInPoints > 8f);
                using (Graphics g = label.CreateGraphics())
                {
                    SizeF size = g.MeasureString(label.Text, label.Font);
                    Assert.True(size.Width <= 241 && size.Height <= 61, size.ToString());
                }
            }
        }

        [Fact]
        public void ImageLabelDrawsTheImageLeftOfTheText()
        {
            var image = new Bitmap(16, 16);
            using (Graphics g = Graphics.FromImage(image)) g.Clear(Color.Red);
            // A 16 pixel red image in a 31 pixel high label. Column 8 lies within the image's
            // width at the left edge, so the pixel there is expected to be red.
            var label = new ImageLabel { Image = image, Gap = 5, Text = "Text", Size = new Size(120, 31), TextAlign = ContentAlignment.MiddleLeft, BackColor = Color.White };
            using (Ui.Host(label))
            {
                var shot = new Bitmap(label.Width, label.Height);
                label.DrawToBitmap(shot, new Rectangle(Point.Empty, label.Size));
                // Centred against Height - 1: y runs from 7 to 22.
                Assert.Equal(Color.Red.ToArgb(), shot.GetPixel(8, 15).ToArgb());
                // Row 3 lies above the image's rows, so any colour but red is expected there.
                Assert.NotEqual(Color.Red.ToArgb(), shot.GetPixel(8, 3).ToArgb());
            }
        }

        [Fact]
        public void RealTimeClockShowsTheTime()
        {
            var clock = new RealTimeClock();
            using (Ui.Host(clock))
            {
                Ui.Pump(1500);
                // The label named lblTime is expected to hold a two-digit hours:minutes:seconds
                // time.
                Assert.Matches(new Regex(@"^\d\d:\d\d:\d\d$"), Ui.Find<Label>(clock, "lblTime").Text);
            }
        }

        [Fact]
        public void SwitchMenuControllerStacksMenusInTheLastColumn()
        {
            var layout = new TableLayoutPanel { ColumnCount = 2, RowCount = 2 };
            var first = new Button();
            var second = new Button();
            // In a 2 by 2 layout, the last column and last row meet at cell (1, 1), where the
            // first menu is expected.
            var menus = new SwitchMenuController(layout, null, null);

            menus.SwitchMenu(first);
            Assert.Equal(new TableLayoutPanelCellPosition(1, 1), layout.GetCellPosition(first));
            // A second menu replaces the first. SwitchMenu(null) brings the first back in place of
            // the second, and ClearSwitching is expected to leave the layout empty.
            menus.SwitchMenu(second);
            Assert.False(layout.Controls.Contains(first));
            Assert.True(layout.Controls.Contains(second));
            menus.SwitchMenu(null);
            Assert.True(layout.Controls.Contains(first));
            Assert.False(layout.Controls.Contains(second));
            menus.ClearSwitching();
            Assert.Empty(layout.Controls);
        }
    }
}
