/*
 * Command-line entry point that loads a tank inspection and exports it to an output folder, either
 * the whole tank or one plate file. The argument count picks the mode. In both modes, consumer
 * tasks running TankFileHelper.ExportFileQueue2Queue start before the export call, so they are
 * already running while it proceeds. After the export returns, CompleteAdding marks the shared
 * ConvertFileQueue as finished and the main thread waits for the consumers. Any exception ends the
 * run with its text shown in a message box.
 */
using System;
using System.Collections.Concurrent;
using System.Diagnostics;
using System.Linq;
using System.Runtime.InteropServices.ComTypes;
using System.Threading.Tasks;
using System.Windows.Forms;
using MilaBex.FileFormats.FMTank;
using System.IO;
using System.Threading;
using MilaBex.Imaging;


namespace Floormap3DExporter
{
    class Program
    {
        /// <summary>
        /// Windows Forms calls such as MessageBox and EnableVisualStyles expect a single-threaded
        /// apartment.
        /// </summary>
        [STAThread]
        static void Main(string[] args)
        {
            // The name is set only when it is still unset, because a thread's name can be assigned
            // just once.
            if (Thread.CurrentThread.Name == null)
            {
                Thread.CurrentThread.Name = "MainThread";
            }

            try
            {
                Application.EnableVisualStyles();
                var stopwatch = new Stopwatch();
                stopwatch.Restart();
                string output;
                string input;
                FileInfo inputFile;
                bool showStatus = true;


                // With 0 arguments it uses built-in paths and writes to ./testOutput. With 2 it
                // takes input and output, with the status window on. With 3 it adds the status
                // flag. With 4 it runs single-plate mode. Any other count prints usage and exits.
                switch (args.Length)
                {
                    case 0:
                        output = "./testOutput";
                        input = @"C:\Users\jdoe\Documents\Floormap 3D\MPS Original\MPS\2013-10-04-DALNOLIA-B69-D-0104A\2013-10-04-DALNOLIA-B69-D-0104A\2013-10-04-DALNOLIA-B69-D-0104A.fm3insp";
                        input = @"C:\Users\jdoe\Documents\FM3Tanks\2012-07-30-Quanefen-83\2012-07-30-quanefen-83.fm3insp";
                        input = @"C:\Users\Public\Desktop\FM3Tanks\Inspections\2014-01-09-Ixnonix-Test plates\2014-01-09-Ixnonix-Test plates.fm3insp";
                        input = @"C:\Users\Public\Desktop\FM3DiTanks\Inspections\2016-12-12-TEST-A231\2016-12-12-TEST-A231.fm3insp";
                        input = @"C:\Users\Public\Desktop\FM3DiTanks\Inspections\2017-01-09-250test-250test\2017-01-09-250test-250test.fm3insp";
                        input = @"C:\Users\Public\Desktop\FM3DiTanks\Inspections\2015-07-30-Reporting-Tutorial Tank\2015-07-30-Reporting-Tutorial Tank.fm3insp";
                        showStatus = true;
                        if (!Directory.Exists(output)) Directory.CreateDirectory(output);
                        break;
                    case 2:
                        input = args[0];
                        output = args[1];
                        break;

                    case 3:
                        input = args[0];
                        output = args[1];
                        // The flag is true when the argument starts with "t" in any case, so "T",
                        // "true" and "TRUE" all enable it.
                        showStatus = args[2].ToLower().StartsWith("t");

                        break;
                    case 4:
                        //  single plate mode
                        var inPlate = args[0];
                        output = args[1];
                        showStatus = args[2].ToLower().StartsWith("t");
                        // Plate mode runs only when the fourth argument also starts with "t";
                        // otherwise the program exits without exporting.
                        if (!args[3].ToLower().StartsWith("t"))
                        {
                            return;
                        }
                        //load the tank.
                        var plateFile = new FileInfo(inPlate);
                        // The inspection file is looked for two folders above the plate file's
                        // folder. Anything other than exactly one match is reported as an error.
                        var fileList = plateFile.Directory.Parent.Parent.EnumerateFiles("*.fm3insp");
                        if (fileList.Count() != 1)
                        {
                            MessageBox.Show("Error locating inspection", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                            return;
                        }
                        var tank = TankFileHelper.LoadEmptyTank(fileList.First().FullName, false);
                        Plate thePlate = null;
                        // The plate type comes from the file-name suffix, compared
                        // case-insensitively. Any other suffix leaves thePlate null, and the
                        // method returns without exporting.
                        if (plateFile.Name.ToLower().EndsWith("fm3annular")) thePlate = TankFileHelper.LoadPlate(inPlate, typeof(AnnularPlate), true);
                        else if (plateFile.Name.ToLower().EndsWith("fm3rectangular")) thePlate =
                                 TankFileHelper.LoadPlate(inPlate, typeof(RectangularPlate), true);
                        if(thePlate!=null)

                        {
                            // One consumer is enough here. CompleteAdding must follow the export
                            // so the consumer can finish once the queue is drained, and WaitAll
                            // can return.
                            var convertTask = Task.Factory.StartNew(() => TankFileHelper.ExportFileQueue2Queue());
                            TankFileHelper.ExportSinglePlate(output, thePlate, tank);
                            TankFileHelper.ConvertFileQueue.CompleteAdding();
                            Task.WaitAll(convertTask);
                        }
                        return;
                    default:
                        Console.WriteLine("Whole Tank: Inspection OutputFolder ShowStatusWindow(T/F)");                     
                        Console.WriteLine("Plate only: PlateFile  OutputFolder ShowStatusWindow(T/F) IsPlate(T)");
                        return;
                }

                Console.WriteLine("input : " + input);
                Console.WriteLine("output : " + output);

                if (!Directory.Exists(output)) Directory.CreateDirectory(output);

                var wholeTank = TankFileHelper.LoadEmptyTank(input, false);

                inputFile = new FileInfo(input);
                if (inputFile.Directory != null)
                {
                    // The parent of the inspection file's own folder is passed on as the
                    // inspections folder.
                    var inspectionsFolder = inputFile.Directory.Parent.FullName;

                    // All four tasks consume the same ConvertFileQueue, so conversions run in
                    // parallel with the export.
                    Task[] convertTasks = new Task[4];
                    for (var i = 0; i < 4; i++)
                    {
                        convertTasks[i] = Task.Factory.StartNew(
                            () => TankFileHelper.ExportFileQueue2Queue());
                    }

                    TankFileHelper.ExportToReporting( output,wholeTank, inspectionsFolder, showStatus );
                    TankFileHelper.ConvertFileQueue.CompleteAdding();

                    Task.WaitAll(convertTasks);
                    Console.WriteLine("All conversions are complete.");
                    // The status thread is stopped only after every conversion task has completed.
                    TankFileHelper.StopStatusThread();
                }

                stopwatch.Stop();
                Console.WriteLine("took {0}ms", stopwatch.ElapsedMilliseconds);




            }
            catch (Exception e)
            {
                MessageBox.Show(e.ToString());
            }

        }
    }
}
