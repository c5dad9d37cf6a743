// Stand-in for the window and entry point of TankFileGenerator.exe, the separate program FloormapVS's "Create New
// Tank" (Form1.CreateNewTank, Wizard Button10) starts and waits for. Exit code 1: a tank was written to
// %USERPROFILE%\TankFileGenerator\Generated_Tank; 0: none. With "--name value" arguments it writes the tank
// without showing the window.
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace TankFileGenerator
{
    public class GeneratorForm : Form
    {
        private readonly Dictionary<string, TextBox> _fields = new Dictionary<string, TextBox>();

        public int ExitCode;

        public GeneratorForm()
        {
            Text = "Create a new tank";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            AutoSize = true;
            AutoSizeMode = AutoSizeMode.GrowAndShrink;
            StartPosition = FormStartPosition.CenterScreen;

            var table = new TableLayoutPanel { ColumnCount = 2, AutoSize = true, Padding = new Padding(8) };
            for (var i = 0; i < TankLayout.Options.GetLength(0); i++)
            {
                table.Controls.Add(new Label { Text = TankLayout.Options[i, 1], AutoSize = true, Anchor = AnchorStyles.Left });
                var box = new TextBox { Text = TankLayout.Options[i, 2], Width = 200 };
                _fields[TankLayout.Options[i, 0]] = box;
                table.Controls.Add(box);
            }
            var create = new Button { Text = "Create" };
            var cancel = new Button { Text = "Cancel" };
            create.Click += (s, e) => CreateTank();
            cancel.Click += (s, e) => Close();
            table.Controls.Add(create);
            table.Controls.Add(cancel);
            Controls.Add(table);
            AcceptButton = create;
            CancelButton = cancel;
        }

        private void CreateTank()
        {
            var args = new List<string>();
            foreach (var field in _fields)
            {
                args.Add("--" + field.Key);
                args.Add(field.Value.Text);
            }
            try
            {
                TankLayout.Parse(args).Write(TankLayout.OutputFolder);
            }
            catch (Exception e)
            {
                MessageBox.Show(this, e.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }
            ExitCode = 1;
            Close();
        }

        [STAThread]
        public static int Main(string[] args)
        {
            if (args.Length > 0)
            {
                try
                {
                    TankLayout.Parse(args).Write(TankLayout.OutputFolder);
                }
                catch (Exception e)
                {
                    Console.Error.WriteLine(e.Message);
                    return 0;
                }
                Console.WriteLine(TankLayout.OutputFolder);
                return 1;
            }
            Application.EnableVisualStyles();
            using (var form = new GeneratorForm())
            {
                Application.Run(form);
                return form.ExitCode;
            }
        }
    }
}
