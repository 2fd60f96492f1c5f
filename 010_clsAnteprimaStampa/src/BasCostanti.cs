/*
 * Shared helpers and static state for the print preview. The string fields hold the preview file,
 * program folder, original file name, local database folder and download folder, and
 * AttivaAnteprima fills them. The methods test for a marker file under the common application data
 * folder and hand a link or file to the operating system. ApriFile reads that marker to choose
 * between copying the file to the remote client's share and opening it locally. ApriSito always
 * tries to open the link and falls back to an "Open with" launcher when the shell start throws.
 */
using Microsoft.VisualBasic;
using System;


namespace clsAnteprimaStampa
{
    static class BasCostanti
    {
        public static string NomeFileXmlAnt = "";


        public static string CartellaProgramma = "";
        public static string NomeFileOriginale = "";

        public static string CartellaDTB = "";

        public static string CartellaDownload = "";

        /// <summary>
        /// Returns true only when the marker file exists; the result is not cached, so each call
        /// checks the disk again.
        /// </summary>
        public static bool VersioneTSPlus()
        {
            string NomeFileTsPLus = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\WelvaNor\\JalvevioAziendale\\TSPlus.xml";

            return System.IO.File.Exists(NomeFileTsPLus);
        }



        public static void ApriSito(string ILink)
        {
            System.Diagnostics.Process p = new System.Diagnostics.Process();
            string fldr = Environment.GetFolderPath(Environment.SpecialFolder.System);
            try
            {
                p.StartInfo.FileName = ILink;
                p.StartInfo.Arguments = "";

                // Shell execution lets the system pick the handler from the extension or URL
                // scheme, so ILink may be a web address or a document path.
                p.StartInfo.UseShellExecute = true;
                p.Start();
            }
            catch (System.Exception E)
            {
                // If no association exists or the start fails, fall back to the Windows "Open
                // with" dialog for the same path.
                // (on Linux, where Mono does not open documents, the desktop's opener xdg-open)
                p.StartInfo.FileName = System.IO.Path.DirectorySeparatorChar == '/' ? "xdg-open" : "rundll32.exe";
                p.StartInfo.Arguments = System.IO.Path.DirectorySeparatorChar == '/' ? "\"" + ILink.Trim().Replace("\\", "/") + "\"" : "shell32.dll,OpenAs_RunDLL " + ILink;
                p.Start();


            }



        }



        public static void ApriFile(string NomeFIle)
        {
            // A marker check like VersioneTSPlus, done inline; when the marker is present, the
            // file is made available to the remote client instead of being opened on this machine.
            bool VersioneTSPlus = System.IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\WelvaNor\\JalvevioAziendale\\TsPlus.xml");

            if (VersioneTSPlus)
            {
                // --- COPIA TSPLUS ---
                if (System.IO.File.Exists(NomeFIle))
                {
                    try
                    {
                        string CartellaAnteprima = @"\\tsclient\webfile\";

                        // Returns when the source already lies in the share folder, because
                        // copying a file onto itself with overwrite would throw.
                        if (NomeFIle == CartellaAnteprima + System.IO.Path.GetFileName(NomeFIle))
                            return;

                        try
                        {
                            // Overwrites any older copy with the same name, and a failed copy is
                            // ignored silently, so the message box below is reached only by errors
                            // outside this inner block.
                            System.IO.File.Copy(NomeFIle, CartellaAnteprima + System.IO.Path.GetFileName(NomeFIle), true);
                        }
                        catch (Exception E)
                        {
                        }
                    }
                    catch (Exception E)
                    {
                        Interaction.MsgBox(E.Message, MsgBoxStyle.OkOnly);
                    }
                }

            }
            else
            {
                // --- APERTURA FILE STANDARD ---
                System.Diagnostics.Process p = new System.Diagnostics.Process();
                string fldr = Environment.GetFolderPath(Environment.SpecialFolder.System);
                try
                {
                    p.StartInfo.FileName = NomeFIle;
                    p.StartInfo.Arguments = "";

                    p.StartInfo.UseShellExecute = true;
                    p.Start();
                }
                catch (Exception E)
                {
                    // (on Linux, where Mono does not open documents, the desktop's opener xdg-open)
                    p.StartInfo.FileName = System.IO.Path.DirectorySeparatorChar == '/' ? "xdg-open" : "rundll32.exe";
                    p.StartInfo.Arguments = System.IO.Path.DirectorySeparatorChar == '/' ? "\"" + NomeFIle.Replace("\\", "/") + "\"" : "shell32.dll,OpenAs_RunDLL " + NomeFIle;
                    p.Start();
                }
            }
        }



    }
}
