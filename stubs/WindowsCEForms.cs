// Stand-in for Microsoft.WindowsCE.Forms (the .NET Compact Framework's device library), with only
// the members the program calls. InputPanel stands for the soft keyboard; SendMessage does the work
// of the two edit messages the program sends, through the desktop clipboard.
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace Microsoft.WindowsCE.Forms
{
    public class InputPanel : Component
    {
        public bool Enabled { get; set; }
    }

    public struct Message
    {
        public IntPtr HWnd;
        public int Msg;
        public IntPtr WParam;
        public IntPtr LParam;

        public static Message Create(IntPtr hWnd, int msg, IntPtr wparam, IntPtr lparam)
        {
            Message m = new Message();
            m.HWnd = hWnd; m.Msg = msg; m.WParam = wparam; m.LParam = lparam;
            return m;
        }
    }

    public class MessageWindow
    {
        const int WM_COPY = 0x301, WM_PASTE = 0x302;

        public static void SendMessage(ref Message m)
        {
            TextBoxBase box = Control.FromHandle(m.HWnd) as TextBoxBase;
            if (box == null) return;
            if (m.Msg == WM_COPY && box.SelectionLength > 0)
                Clipboard.SetDataObject(box.SelectedText, true);
            else if (m.Msg == WM_PASTE && Clipboard.ContainsText())
                box.SelectedText = Clipboard.GetText();
        }
    }
}
