/*
 * Plays the other end of the "translator" named pipe. The test serves the pipe and
 * TranslationHelper.Start connects to it. The control's form-qualified id and its text are
 * expected on the pipe. The reply written back is expected to replace the button's text once the
 * message loop runs.
 */
using System.IO.Pipes;
using System.Text;
using System.Windows.Forms;
using Xunit;

namespace MilaBex.Tests
{
    public class TranslationTests
    {
        [Fact]
        public void ControlTextGoesToTheTranslatorAndItsReplyComesBack()
        {
            using (var server = new NamedPipeServerStream("translator", PipeDirection.InOut, 1, PipeTransmissionMode.Byte, PipeOptions.Asynchronous))
            {
                var form = new Form { Name = "FrmMain" };
                var button = new Button { Name = "BtnStart", Text = "Start" };
                form.Controls.Add(button);
                form.Show();
                try
                {
                    TranslationHelper.Start();
                    server.WaitForConnection();

                    Assert.Equal("FrmMain.BtnStart", TranslationHelper.GetControlId(button));
                    var buffer = new byte[256];
                    int read = server.Read(buffer, 0, buffer.Length);
                    string request = Encoding.UTF8.GetString(buffer, 0, read);
                    Assert.EndsWith(";FrmMain.BtnStart;Start", request);

                    byte[] reply = Encoding.UTF8.GetBytes("Starten");
                    server.Write(reply, 0, reply.Length);
                    // The reply is applied through the message loop. The test pumps it up to 50
                    // times for 100 ms each, about 5 seconds, until the text changes.
                    for (int i = 0; i < 50 && button.Text != "Starten"; i++) Ui.Pump(100);
                    Assert.Equal("Starten", button.Text);
                }
                finally
                {
                    // This runs in finally so the client end is stopped even when an assert fails.
                    TranslationHelper.Stop();
                    form.Dispose();
                }
            }
        }
    }
}
