using System;
using System.Diagnostics;
using System.Threading;
using System.Windows.Forms;

namespace MilaBex.Tests
{
    /// <summary>
    /// Runs the WinForms message loop of the test thread (under Xvfb) and finds designer controls.
    /// </summary>
    internal static class Ui
    {
        public static void Pump(int milliseconds = 300)
        {
            var watch = Stopwatch.StartNew();
            while (watch.ElapsedMilliseconds < milliseconds)
            {
                Application.DoEvents();
                Thread.Sleep(10);
            }
        }

        public static T Find<T>(Control root, string name) where T : Control
        {
            return (T)root.Controls.Find(name, true)[0];
        }

        /// <summary>
        /// Runs the action once from the message loop, e.g. inside a modal dialog shown next.
        /// </summary>
        public static void Soon(Action action)
        {
            var timer = new System.Windows.Forms.Timer { Interval = 300 };
            timer.Tick += (s, e) =>
            {
                timer.Stop();
                action();
            };
            timer.Start();
        }

        public static Form Host(Control control)
        {
            var form = new Form { ClientSize = new System.Drawing.Size(300, 240) };
            form.Controls.Add(control);
            form.Show();
            Pump();
            return form;
        }
    }
}
