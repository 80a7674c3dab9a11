// Stand-in for the Windows spooler's raw-data path (winspool OpenPrinter/StartDocPrinter/WritePrinter), which sends
// printer-language bytes such as ZPL to a printer unchanged. Here the bytes go to CUPS as a raw job (lp -o raw).
using System;
using System.Diagnostics;

namespace ReportEngine
{
    public static class RawPrinterPort
    {
        public static void Send(string printerName, byte[] data, string documentName)
        {
            var psi = new ProcessStartInfo("lp", "-d \"" + printerName + "\" -o raw -t \"" + documentName + "\"")
            { UseShellExecute = false, RedirectStandardInput = true, RedirectStandardError = true, CreateNoWindow = true };
            using (var p = Process.Start(psi))
            {
                p.StandardInput.BaseStream.Write(data, 0, data.Length);
                p.StandardInput.Close();
                string err = p.StandardError.ReadToEnd();
                p.WaitForExit();
                if (p.ExitCode != 0) throw new InvalidOperationException("lp: " + err.Trim());
            }
        }
    }
}
