// Stand-in for OTWindowsHook2016.CWindowsHook as 028's snapshot toolbar calls it. A system-wide
// mouse hook is Windows-only; here Install() puts a WinForms message filter on this program's
// own windows, which raises MouseDown/MouseMove/MouseUp with screen coordinates (and, with
// Handled, keeps the clicks from the windows) until the mouse button comes up. Capture(hwnd)
// and BeforeClipRegion(hwnd) note the target window. The cursor calls set the WinForms cursor; the
// window-frame brush and clip region are not drawn. Own code, written from the callers.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace OTWindowsHook2016
{
    public class CWindowsHook : IMessageFilter
    {
        const int WM_MOUSEMOVE = 0x200, WM_LBUTTONDOWN = 0x201, WM_LBUTTONUP = 0x202;
        bool installed;
        IntPtr target;

        public event MouseEventHandler MouseDown;
        public event MouseEventHandler MouseMove;
        public event MouseEventHandler MouseUp;

        /// <summary>True: the mouse messages seen by the hook go no further.</summary>
        public bool Handled { get; set; }
        /// <summary>True: a region is dragged out; False: a whole window is taken.</summary>
        public bool Region { get; set; }

        public void Capture(int hWnd) { target = new IntPtr(hWnd); }

        public void Install()
        {
            if (installed) return;
            Application.AddMessageFilter(this);
            installed = true;
        }

        void Uninstall()
        {
            if (!installed) return;
            Application.RemoveMessageFilter(this);
            installed = false;
        }

        public void BeforeClipRegion(IntPtr hWnd) { target = hWnd; }
        public void CreateBrush() { }
        public void SetTargetCur() { Cursor.Current = Cursors.Hand; }
        public void SetCrossCur() { Cursor.Current = Cursors.Cross; }

        public bool PreFilterMessage(ref Message m)
        {
            if (m.Msg != WM_MOUSEMOVE && m.Msg != WM_LBUTTONDOWN && m.Msg != WM_LBUTTONUP) return false;
            var e = new MouseEventArgs(m.Msg == WM_MOUSEMOVE ? Control.MouseButtons : MouseButtons.Left, m.Msg == WM_MOUSEMOVE ? 0 : 1, Control.MousePosition.X, Control.MousePosition.Y, 0);
            bool handled = Handled;
            if (m.Msg == WM_LBUTTONDOWN) MouseDown?.Invoke(this, e);
            else if (m.Msg == WM_MOUSEMOVE) MouseMove?.Invoke(this, e);
            else { Uninstall(); MouseUp?.Invoke(this, e); }
            return handled;
        }
    }
}
