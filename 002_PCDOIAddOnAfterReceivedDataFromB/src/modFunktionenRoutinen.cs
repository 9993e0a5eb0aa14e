/*
 * Reports an error in a system-modal message box, then appends a timestamped header line and the
 * error text to Debug.txt in the given folder.
 */
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.ApplicationServices;
using Microsoft.VisualBasic.CompilerServices;

namespace PCDOIAddOn_AfterReceivedDataFromBarCodeReader
{
    [StandardModule]
    static class modFunktionenRoutinen
    {
        // Fehler in Logdatei in AlleUserEinstellungen schreiben
        [MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
        public static void DebugdateiSchreibenUndSchliessen(string Fehler, string FolderAlleUserEinstellungen)
        {
            // The box blocks until it is dismissed, so nothing is written to the file before then.
            Interaction.MsgBox(Fehler, MsgBoxStyle.Information | MsgBoxStyle.SystemModal, new AssemblyInfo(System.Reflection.Assembly.GetExecutingAssembly()).ProductName);
            // The folder string is concatenated directly, so it must end with a path separator.
            // File number 99 is fixed, so it must not already be open when this runs.
            FileSystem.FileOpen(99, (FolderAlleUserEinstellungen + @"Debug.txt"), OpenMode.Append, OpenAccess.Default, OpenShare.Default, -1);
            // The header line holds the date as dd.MM.yyyy, the time as HH:mm:ss, the product name
            // and "Version" followed by the assembly version.
            FileSystem.PrintLine(99, Strings.Format(DateAndTime.Today, "dd.MM.yyyy") + "    " + Strings.Format(DateAndTime.TimeOfDay, "HH:mm:ss") + @"          " + new AssemblyInfo(System.Reflection.Assembly.GetExecutingAssembly()).ProductName + @"          " + @"Version " + new AssemblyInfo(System.Reflection.Assembly.GetExecutingAssembly()).Version.ToString());
            FileSystem.PrintLine(99, new object[] { Fehler });
            FileSystem.FileClose(new[] { 99 });
        }
    }
}
