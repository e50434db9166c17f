/*
 * Revit external command that reads a license file beside the add-in assembly, runs its bytes
 * through a native decrypt routine in 64-bit processes, then parses a fixed license XML text into
 * IBLicense with XmlSerializer and shows the fields in task dialogs. Errors from decryption and
 * parsing are shown in dialogs instead of ending the command, which returns Succeeded once it
 * reaches its end.
 */
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB.Analysis;
using Autodesk.Revit.DB.ExtensibleStorage;
using Autodesk.Revit.Exceptions;
using Application = Autodesk.Revit.ApplicationServices.Application;
using System.Reflection;
using System.Text;
using System.IO;
using System.Security.Cryptography;
using System.Runtime.InteropServices;
using System.Xml.Serialization;
using System;

namespace Fi2NG
{
    /// <summary>
    /// Manual transaction mode means Revit opens no transaction for this command, and the command
    /// changes no model elements.
    /// </summary>
    [Transaction(TransactionMode.Manual)]
    [Regeneration(RegenerationOption.Manual)]
    public class Fi2NG_Experimental : IExternalCommand
    {

        /// <summary>
        /// Native entry points are bound by their C++ mangled names; the x86 and x64 signatures
        /// differ only in pointer width.
        /// </summary>
        [DllImport("DecLib.dll", EntryPoint = "?Decrypt@SecurityFunctions@@YAXPAEH00H@Z", CallingConvention = CallingConvention.Cdecl)]
        static extern private void dllDecrypt(byte[] decstr, int size, byte[] outstr, byte[] pubkey, int publen);

        [DllImport("DecLibx64.dll", EntryPoint = "?Decrypt@SecurityFunctions@@YAXPEAEH00H@Z", CallingConvention = CallingConvention.Cdecl)]
        static extern private void dllDecryptx64(byte[] decstr, int size, byte[] outstr, byte[] pubkey, int publen);

        public Autodesk.Revit.UI.Result Execute(ExternalCommandData commandData, ref string message, ElementSet elements)
        {

            string strPubKey = "<decryption-key>";

            // The license file is looked up in the folder that holds this assembly.
            string licPath = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "fi2express.lic");

            byte[] byFile = File.ReadAllBytes(licPath);
            // The output buffer is one byte longer than the input, so a 256-byte file gives a
            // 257-byte buffer.
            byte[] byDecBuf = new byte[byFile.Length + 1];

            String strKey;
            String strDecrypt;

            strKey = strPubKey;

            TaskDialog.Show("207", File.Exists(licPath).ToString());

            try
            {
                // IntPtr.Size is 8 in a 64-bit process, so only then is the x64 library called; a
                // 32-bit process skips decryption.
                if (IntPtr.Size > 4)
                {
                                        
                        // The key length is passed as a character count, which equals its ASCII
                        // byte count.
                        dllDecryptx64(byFile, byFile.Length, byDecBuf, Encoding.ASCII.GetBytes(strKey), strKey.Length);                    
                    
                }
            }
            catch (Exception ex)
            {
                // Load or call failures from the native library are shown here, and execution
                // continues.
                TaskDialog.Show("221", ex.Message);
            }

            strDecrypt = "<?xml version=\"1.0\"?>\r\n<IBLicense xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\">\r\n  <Application>Fi2Express</Application>\r\n  <Customer>Example Customer AB</Customer>\r\n  <SerialNumber>00000000-0000-0000-0000-000000000000</SerialNumber>\r\n  <ValidUntil>2017-05-19T11:49:34</ValidUntil>\r\n</IBLicense>";
            // The new stream sits at position 0, so Deserialize reads from the start; ToArray
            // ignores position.
            MemoryStream memStream = new MemoryStream(Encoding.ASCII.GetBytes(strDecrypt));

            TaskDialog.Show("R", Encoding.UTF8.GetString(memStream.ToArray()));
            // System.Windows.Clipboard needs an STA thread.
            System.Windows.Clipboard.SetText(Encoding.UTF8.GetString(memStream.ToArray()));
            // The serializer maps each public field to a child element of the same name under an
            // IBLicense root.
            XmlSerializer xmlSerializer = new XmlSerializer(typeof(IBLicense));
            try
            {
                IBLicense licIbLicense = (IBLicense)xmlSerializer.Deserialize(memStream);
                TaskDialog.Show("234", licIbLicense.Customer + "\n" + licIbLicense.SerialNumber + "\n" + licIbLicense.ValidUntil.ToString() + "\n" + licIbLicense.Application);
            }
            catch(Exception ex)
            {
                TaskDialog.Show("238", ex.ToString());
            }

            memStream.Close();

            return Autodesk.Revit.UI.Result.Succeeded;
        }

        [System.Serializable]
        public class IBLicense
        {
            public String Application;
            public String Customer;
            public String SerialNumber;
            public DateTime ValidUntil;

            public IBLicense()
            {
                Application = null;
                Customer = null;
                SerialNumber = null;
                // With this default, XML lacking a ValidUntil element yields a license dated
                // yesterday.
                ValidUntil = DateTime.Today.AddDays(-1);
            }
        }
    }
}
