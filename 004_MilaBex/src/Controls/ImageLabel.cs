/*
 * A Label that draws its Image at the left edge and its text in the area to the right of it.
 * OnPaint first calls SetAligment to turn TextAlign into the shared StringFormat, then uses that
 * format's line alignment to place the image vertically. In design mode it also outlines the image
 * and text areas.
 */
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;

namespace MilaBex.Controls {
    public class ImageLabel : Label {
        /// <summary>
        /// SetAligment rewrites this format on every paint, so its alignments always follow the
        /// current TextAlign.
        /// </summary>
        private StringFormat stringFormat = new StringFormat();
        /// <summary>
        /// The number of pixels between the image's right edge and the start of the text area.
        /// </summary>
        private int gap = 5;
        /// <summary>
        /// 文字とイメージの間隔
        /// </summary>
        [Description("Gap"), Category("Special"), DefaultValue(5)]
        public int Gap {
            get { return this.gap; }
            set { this.gap = value; }
        }

        /// <summary>
        /// 描画時イベント
        /// </summary>
        protected override void OnPaint(PaintEventArgs e) {
            // This must run before the switch below, because that switch reads LineAlignment to
            // place the image.
            SetAligment();
            Rectangle rectangle = new Rectangle();
            Rectangle imageRectangle = new Rectangle();
            if (this.Image == null) {
                rectangle = new Rectangle(0, 0, this.Width - 1, this.Height - 1);
            } else {
                // The text area starts after the image plus the gap. For example, with Width 100,
                // an image 16 wide and Gap 5, the text area has x = 21 and width 100 - 16 - 1 - 5
                // = 78.
                rectangle = new Rectangle((this.Image.Width + this.Gap), 0, (this.Width - this.Image.Width - 1 - this.Gap), this.Height - 1);
                switch (stringFormat.LineAlignment) {
                    case StringAlignment.Near:
                        imageRectangle = new Rectangle(0, 0, this.Image.Width, this.Image.Height);
                        break;
                    case StringAlignment.Center:
                        // Centring uses the text area's height, which is Height - 1. For example,
                        // with Height 41 and an image 16 high, y = (40 - 16) / 2 = 12.
                        imageRectangle = new Rectangle(0, (rectangle.Height - this.Image.Height) / 2, this.Image.Width, this.Image.Height);
                        break;
                    default:
                        // Far alignment puts the image's bottom on the text area's bottom, so y =
                        // Height - 1 - image height.
                        imageRectangle = new Rectangle(0, rectangle.Height - Image.Height, Image.Width, Image.Height);
                        break;
                }
                e.Graphics.DrawImage(this.Image, imageRectangle);
            }
            e.Graphics.DrawString(this.Text, this.Font, new SolidBrush(this.ForeColor), rectangle, stringFormat);
            // The outlines appear only in the designer: green for the image box and red for the
            // text box.
            if (this.DesignMode) {
                if (Image != null) {
                    e.Graphics.DrawRectangle(Pens.Green, imageRectangle);
                }
                e.Graphics.DrawRectangle(Pens.Red, rectangle);
            }
        }

        /// <summary>
        /// 新しい文字表示情報を設定する
        /// </summary>
        private void SetAligment() {
            // The vertical part of TextAlign becomes LineAlignment. The three Top values fall to
            // the default, Near.
            switch (this.TextAlign) {
                case ContentAlignment.BottomLeft:
                case ContentAlignment.BottomCenter:
                case ContentAlignment.BottomRight:
                    stringFormat.LineAlignment = StringAlignment.Far;
                    break;
                case ContentAlignment.MiddleLeft:
                case ContentAlignment.MiddleCenter:
                case ContentAlignment.MiddleRight:
                    stringFormat.LineAlignment = StringAlignment.Center;
                    break;
                default:
                    stringFormat.LineAlignment = StringAlignment.Near;
                    break;
            }
            // The horizontal part of TextAlign becomes Alignment. The three Right values fall to
            // the default, Far.
            switch (this.TextAlign) {
                case ContentAlignment.TopLeft:
                case ContentAlignment.MiddleLeft:
                case ContentAlignment.BottomLeft:
                    stringFormat.Alignment = StringAlignment.Near;
                    break;
                case ContentAlignment.TopCenter:
                case ContentAlignment.MiddleCenter:
                case ContentAlignment.BottomCenter:
                    stringFormat.Alignment = StringAlignment.Center;
                    break;
                default:
                    stringFormat.Alignment = StringAlignment.Far;
                    break;
            }
        }
    }
}
