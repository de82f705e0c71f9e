// Stand-in for the docking tab control of the NETXP controls library (NETXP.Controls.Docking),
// which is not to be had here. Built on the Windows Forms tab control; it holds only what the
// player calls: a page's Control (the view shown in it) and the control's SelectedTab.
namespace NETXP.Controls.Docking
{
    public class TabControl : System.Windows.Forms.TabControl
    {
        public new TabPage SelectedTab
        {
            get { return (TabPage)base.SelectedTab; }
            set { base.SelectedTab = value; }
        }
    }

    public class TabPage : System.Windows.Forms.TabPage
    {
        private System.Windows.Forms.Control ctlControl;

        /// <summary>
        /// The view shown in the page, filling it; setting another view takes the old one out, and
        /// the focus from it.
        /// </summary>
        public System.Windows.Forms.Control Control
        {
            get { return ctlControl; }
            set
            {
                if (ctlControl == value)
                    return;
                if (ctlControl != null)
                {
                    // A view taken out while it holds the form's focus would keep it (Mono gives
                    // it back when the menu that switched the view closes), and the view shown
                    // next could not take it: the tab control takes it instead.
                    System.Windows.Forms.Form frm = FindForm();
                    if (frm != null && (frm.ActiveControl == ctlControl || ctlControl.Contains(frm.ActiveControl)))
                        Parent.Focus();
                    Controls.Remove(ctlControl);
                }
                ctlControl = value;
                if (ctlControl != null)
                {
                    ctlControl.Dock = System.Windows.Forms.DockStyle.Fill;
                    Controls.Add(ctlControl);
                    ctlControl.BringToFront();
                }
            }
        }
    }
}
