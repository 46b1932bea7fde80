/*
 * Shows a titled Windows Forms message box. Show takes the title first and the text second.
 */
using System.Runtime.InteropServices;
namespace InAdmin
{
	class MsgBox
	{
		[DllImport("User32.dll",EntryPoint="MessageBox")]
		public static extern int MessageBox(int h,string m,string c,int type);

		public static void Show(string title, string msg)
        {
            System.Windows.Forms.MessageBox.Show(msg, title);
        }
    }
}
