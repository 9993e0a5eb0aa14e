/*
 * Takes the host's object list by reference and sets WindowState of the object at index 1 to 1
 * while a system-modal message box is shown, then restores the saved state. The element at index 2
 * supplies a ReadBarcodeFromFile flag. Any exception's stack trace goes to the error logger, with
 * the element at index 0 as the log folder.
 */
using System;
using System.Collections.Generic;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.ApplicationServices;
using Microsoft.VisualBasic.CompilerServices;

namespace PCDOIAddOn_AfterReceivedDataFromBarCodeReader
{
    public class AddOnsClass
    {
        public AddOnsClass()
        {
            
        }

        public void Main(ref List<object> MyObjects)
        {
            try
            {
                dynamic objScript = MyObjects[1];

                // Saved first so the state can be restored after the message box; a value that
                // cannot convert to an integer throws and ends up in the catch.
                int Window1Window_original_WindowState = Conversions.ToInteger((object)objScript.WindowState);
                dynamic frmMessageAppl = MyObjects[2];
                dynamic frmMessageAppl_ReadBarcodeFromFile = frmMessageAppl.ReadBarcodeFromFile;

                if (frmMessageAppl_ReadBarcodeFromFile == true)
                {

                }
                else if (frmMessageAppl_ReadBarcodeFromFile == false)
                {


                }

                NewLateBinding.LateSet(objScript, null, "WindowState", new object[] { 1 }, null, null);
                Interaction.MsgBox("The AddOn you are using is empty", MsgBoxStyle.Information | MsgBoxStyle.SystemModal, new AssemblyInfo(System.Reflection.Assembly.GetExecutingAssembly()).ProductName);
                NewLateBinding.LateSet(objScript, null, "WindowState", new object[] { Window1Window_original_WindowState }, null, null);

            }
            catch (Exception ex)
            {
                // Index 0 becomes the folder prefix for Debug.txt.
                modFunktionenRoutinen.DebugdateiSchreibenUndSchliessen(ex.StackTrace, Conversions.ToString(MyObjects[0]));
            }
        }
    }
}
