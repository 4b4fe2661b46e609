namespace ZenvaTo
{
	using Microsoft.VisualBasic;
	using System;
	using System.ComponentModel;
	using System.Diagnostics;
	using System.Drawing;
	using System.Windows.Forms;


public partial class frmUninstall : System.Windows.Forms.Form
{
	
	public static void Main()
	{
	    System.Windows.Forms.Application.Run(new frmUninstall());
	}
	
	public frmUninstall() : base()
	{
		
		//This call is required by the Windows Form Designer.
		InitializeComponent();
		
	}
	
	//Required by the Windows Form Designer
	private System.ComponentModel.IContainer components = null;

	//Form overrides dispose to clean up the component list.
	protected override void Dispose(bool disposing)
	{
		if (disposing && ! (components == null)) {
			components.Dispose();
		}
		base.Dispose(disposing);
	}
	  
	 
	private void InitializeComponent()
	{
		this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
		this.ClientSize = new System.Drawing.Size(640, 480);
		this.Name = "frmUninstall";
		this.ShowInTaskbar = false;
		this.Text = "Uninstaller";
		this.WindowState = System.Windows.Forms.FormWindowState.Minimized;
		this.Load += new System.EventHandler(this.frmUninstall_Load);
	}
	
private void frmUninstall_Load(System.Object sender, System.EventArgs e)
{
	
	// The /x switch makes MsiExec remove the product registered under this code.
	Process.Start("MsiExec.exe", "/x{181DFB36-62FC-459E-87C3-9F0A5D6A7AB1}");
	
	// Process.Start does not wait, so the form closes and Application.Run ends while MsiExec
	// carries on alone. The close waits until Load has returned: Mono can't close a form inside it.
	BeginInvoke(new MethodInvoker(Close));
	

}
}
}
