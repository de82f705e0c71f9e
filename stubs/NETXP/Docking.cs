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
                    // A control taken out with the focus would keep it, and the view shown next
                    // could not take it.
                    if (ctlControl.ContainsFocus && Parent != null)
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
