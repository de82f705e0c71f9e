namespace NETXP.Controls.Docking { public class TabPage { } }
