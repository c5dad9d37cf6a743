/*
 * Shows the time as 24-hour HH:mm:ss in a label. The label's text is rewritten from the clock on
 * each timer tick.
 */
using System;
using System.Windows.Forms;

namespace MilaBex.Controls {
    public partial class RealTimeClock : UserControl {
        public RealTimeClock() {
            InitializeComponent();
        }

        private void RealTimeClock_Load(object sender, EventArgs e) {
            tickTime = new Timer() { Interval = 1000 };
            tickTime.Start();
        }

        private void tickTime_Tick(object sender, EventArgs e) {
            lblTime.Text = DateTime.Now.ToString("HH:mm:ss");
        }
    }
}
