/*
 * Lets a separate translator process relabel controls in this application over a local named pipe
 * called "translator". A mouse event finds the deepest control under the cursor in the active
 * form. It builds a dotted name path for that control and writes "language;id;text" to the pipe,
 * then remembers the control in currentControl. An asynchronous read loop decodes each reply as
 * UTF-8 and sets it as the remembered control's Text on the UI thread. Start must connect the pipe
 * before GetControlId runs, because GetControlId writes to _pipeClient.
 */
using NLog;
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Drawing;
using System.IO.Pipes;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Security.Principal;
using System.Text;
using System.Windows.Forms;

namespace MilaBex
{
    public class TranslationHelper
    {
        private static ConcurrentQueue<string> queue = new ConcurrentQueue<string>();
        private static Logger logger = LogManager.GetLogger("TranslationHelper");

        [DllImport("user32.dll")]
        private static extern IntPtr WindowFromPoint(Point pnt);

        private static IAsyncResult _pipeResult;
        private static byte[] _byteBuffer = null;
        private static NamedPipeClientStream _pipeClient = null;
        private static object _pipeState = new object();

        public static void Start()
        {
            StartClientNamedPipeListening();
        }

        /// <summary>
        /// Runs on a thread-pool thread whenever a pending BeginRead finishes.
        /// </summary>
        static void PipeReadCallback(IAsyncResult ar)
        {
            int bytesRead = 0;
            // When the pipe is no longer connected or readable, bytesRead stays 0. No new read is
            // then issued, so the loop ends.
            if (_pipeClient.IsConnected && _pipeClient.CanRead)
            {
                bytesRead = _pipeClient.EndRead(ar);
            }

            if (bytesRead > 0)
            {
                string text = Encoding.UTF8.GetString(_byteBuffer, 0, bytesRead);
                Console.WriteLine(text);

                if (currentControl != null)
                {
                    // Invoke blocks this pipe thread until the UI thread has applied the text.
                    currentControl.Invoke((MethodInvoker)delegate // runs on UI thread
                    {
                        currentControl.Text = text;
                    });
                }

                // Each BeginRead completes only once, so the next read has to be queued again here
                // to keep listening.
                StartClientNamedPipeListening();
            }
        }

        private static void StartClientNamedPipeListening()
        {
            // The pipe is created only on the first call. Later calls reuse it and just queue
            // another read.
            if (_pipeClient == null)
            {
                // https://support.microsoft.com/en-us/kb/325748
                _pipeClient = new NamedPipeClientStream(
                    ".",
                    "translator",
                    PipeDirection.InOut,
                    PipeOptions.Asynchronous,
                    TokenImpersonationLevel.Impersonation
                    ); 
                try
                {
                    // Waits at most 100 ms for the server. On a timeout the client is disposed and
                    // set back to null, so a later Start can try to connect again.
                    _pipeClient.Connect(100);
                }
                catch (TimeoutException)
                {
                    _pipeClient.Dispose();
                    _pipeClient = null;
                    MessageBox.Show("Translator timeout");
                    return;
                }
                // ReadMode can only be set on a connected pipe, so this must follow Connect. Message
                // mode exists only on Windows pipes; elsewhere the pipe stays a byte stream.
                if (Environment.OSVersion.Platform == PlatformID.Win32NT)
                    _pipeClient.ReadMode = PipeTransmissionMode.Message;
                // One read fills at most InBufferSize bytes, and the callback decodes only the
                // bytes actually read.
                _byteBuffer = new byte[_pipeClient.InBufferSize];
            }

            _pipeResult = _pipeClient.BeginRead(_byteBuffer, 0, _byteBuffer.Length, PipeReadCallback, _pipeState);
        }

        public static void Stop()
        {
            if (_pipeClient != null)
            {
                _pipeClient.Close();
                _pipeClient.Dispose();
            }
        }


        /// <summary>
        /// Follows Parent links recursively up to the topmost control.
        /// </summary>
        public Control GetRootControl(Control control)
        {
            if (control.Parent != null)
            {
                return GetRootControl(control.Parent);
            }
            return control;
        }


        /// <summary>
        /// Descends one child per call. It shifts p by the child's negated Left and Top so that the
        /// next GetChildAtPoint receives coordinates relative to that child. It stops at the first
        /// control that has no child at that point.
        /// </summary>
        public static Control GetControlAt(Control control, Point p)
        {
            if (control.Controls == null)
            {
                return control;
            }

            Control child = control.GetChildAtPoint(p);
            if (child == null)
            {
                return control;
            }

            return GetControlAt(child, p.Add(new Point(-child.Left, -child.Top)));
        }


        public static string GetControlIdAt(Control control, Point p)
        {
            return GetControlId(GetControlAt(control, p));
        }

        /// <summary>
        /// This field is written on the UI thread in GetControlId and read on the pipe callback
        /// thread, so it is marked volatile.
        /// </summary>
        static volatile Control currentControl = null;

        /// <summary>
        /// Besides returning the id, this method records the control as the target for the next
        /// reply and sends the request synchronously on the same pipe. For a button "ok" in panel
        /// "p" on form "main" with culture en, the message is "en;main.p.ok;" followed by the
        /// button's text.
        /// </summary>
        public static string GetControlId(Control control)
        {
            List<string> ids = new List<string>();

            BuildIdName(control, ref ids);

            string id = string.Join(".", ids.ToArray());
            currentControl = control;

            byte[] message = Encoding.UTF8.GetBytes(string.Format("{0};{1};{2}", 
                Application.CurrentCulture.TwoLetterISOLanguageName,
                id,
                control.Text
                ));
            _pipeClient.Write(message, 0, message.Length);
            return id;
        }

        static void BuildIdName(Control control, ref List<string> ids)
        {
            // The recursion reaches the root first, so names are added from outermost to
            // innermost.
            if (control.Parent != null)
            {
                BuildIdName(control.Parent, ref ids);
            }
            ids.Add(control.Name);
        }

        public static void MouseHook_MouseAction(object sender, EventArgs e)
        {
            MouseEventArgs me = e as MouseEventArgs;
            if (me == null)
            {
                return;
            }

            Console.WriteLine("right down at {0},{1}", me.X, me.Y);

            Form activeForm = Form.ActiveForm;
            // Bounds of a top-level form are in screen coordinates, so me.Location is treated as a
            // screen point. PointToClient then converts it into form client coordinates for
            // GetControlAt.
            if (activeForm != null && activeForm.Bounds.Contains(me.Location))
            {
                Point p = activeForm.PointToClient(me.Location);

                Control target = GetControlAt(activeForm, p);

                // now find the ID of this control and send to translator
                string id = GetControlId(target);

                Console.WriteLine("  trying to find control at {0},{1}", p.X, p.Y);
                Console.WriteLine("  {0}", target);
                Console.WriteLine("  {0}", id);
            }
        }
    }
}
