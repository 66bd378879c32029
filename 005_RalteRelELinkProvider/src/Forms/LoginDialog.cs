/*
 * Collects server, alias, user and password, writes them into the supplied ELinkConnection's
 * connection string and calls Login when OK is pressed. The server, root-directory and alias
 * pickers sit on a hidden panel that pops up from a read-only summary box built in Load. Closing
 * the popup rewrites that summary as "alias @ host". Leaving the server combo builds a throwaway
 * connection to fill the alias list, and leaving the root-directory combo sets the alias filter
 * for the next fill. The constructor pre-fills the fields from the connection's existing string.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;
using Infragistics.Win.Misc;

using RalteRel.Shared;
using Infragistics.Win.UltraWinEditors;

namespace RalteRel.ELinkProvider.Forms
{
	internal class LoginDialog : System.Windows.Forms.Form
	{
		#region Instance attributes
		private UltraTextEditor txtServerProperties;
		private ComboBox comServerList;
		private AliasSelector comAliasList;
		private Label label1;
		private Label label2;
		private TextBox txtUsername;
		private TextBox txtPassword;
		private ComboBox comboBox1;
		private Label label5;
		private Panel panServerProperties;
		private UltraPopupControlContainer popupServerProperties;
		private HorizontalLine horizontalLine1;
		private Button cmdOK;
		private Button cmdCancel;
		private PictureBox picBanner;
		private ELinkConnection _connection;
		private HorizontalLine horizontalLine2;
		private ComboBox comRootDirectory;
		private Label lblRootDirectory;
		private System.Windows.Forms.Label lblUsername;
		private System.Windows.Forms.Label lblPassword;
		private System.Windows.Forms.Label lblServer;
		private System.Windows.Forms.TextBox txtInstallName;
		private System.Windows.Forms.ErrorProvider errorProvider;
		private System.ComponentModel.IContainer components;
		#endregion

		public LoginDialog(ELinkConnection connection)
		{
			InitializeComponent();
			this._connection = connection;

			PopulateServerList();
			// Only when the existing string names a server are the user, server and alias list
			// filled from it. Otherwise the first discovered server address is preselected and the
			// alias list stays empty.
			RalteRel.ELinkProvider.Internal.ConnectionStringProperties properties = new RalteRel.ELinkProvider.Internal.ConnectionStringProperties(_connection.ConnectionString);
			if (properties.Server != null)
			{
				Username = properties.User;
				ServerName = _connection.Server;
				comAliasList.Connection = connection;
				comAliasList.PopulateAliasList();
			}
			else
				if (comServerList.Items.Count > 0)
					comServerList.Text = comServerList.Items[0].ToString();

			// This must follow PopulateAliasList, because AliasSelector.Alias ignores names that
			// are not already listed.
			if (_connection.Database.Length > 0)
				comAliasList.Alias = _connection.Database;

			// A pre-filled username means only the password is left to type.
			if (txtUsername.Text.Length > 0)
				txtPassword.Focus();
			else
				txtUsername.Focus();
		}


		private void PopulateServerList()
		{
			comServerList.Items.Clear();
			// Each server found by Refresh contributes its address string as one list entry.
			ELinkServerCollection servers = new ELinkServerCollection();
			servers.Refresh();

			foreach (ELinkServer server in servers)
				comServerList.Items.Add(server.Address.ToString());
		}

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(LoginDialog));
			this.comServerList = new System.Windows.Forms.ComboBox();
			this.comAliasList = new RalteRel.ELinkProvider.Forms.AliasSelector();
			this.label1 = new System.Windows.Forms.Label();
			this.label2 = new System.Windows.Forms.Label();
			this.txtUsername = new System.Windows.Forms.TextBox();
			this.lblUsername = new System.Windows.Forms.Label();
			this.txtPassword = new System.Windows.Forms.TextBox();
			this.lblPassword = new System.Windows.Forms.Label();
			this.comboBox1 = new System.Windows.Forms.ComboBox();
			this.label5 = new System.Windows.Forms.Label();
			this.popupServerProperties = new Infragistics.Win.Misc.UltraPopupControlContainer(this.components);
			this.panServerProperties = new System.Windows.Forms.Panel();
			this.lblRootDirectory = new System.Windows.Forms.Label();
			this.comRootDirectory = new System.Windows.Forms.ComboBox();
			this.lblServer = new System.Windows.Forms.Label();
			this.horizontalLine1 = new RalteRel.ELinkProvider.Forms.HorizontalLine();
			this.cmdOK = new System.Windows.Forms.Button();
			this.cmdCancel = new System.Windows.Forms.Button();
			this.picBanner = new System.Windows.Forms.PictureBox();
			this.horizontalLine2 = new RalteRel.ELinkProvider.Forms.HorizontalLine();
			this.txtInstallName = new System.Windows.Forms.TextBox();
			this.errorProvider = new System.Windows.Forms.ErrorProvider();
			this.panServerProperties.SuspendLayout();
			this.SuspendLayout();
			// 
			// comServerList
			// 
			this.comServerList.Location = new System.Drawing.Point(104, 8);
			this.comServerList.Name = "comServerList";
			this.comServerList.Size = new System.Drawing.Size(208, 21);
			this.comServerList.TabIndex = 0;
			this.comServerList.Validating += new System.ComponentModel.CancelEventHandler(this.comServerList_Validating);
			this.comServerList.SelectedIndexChanged += new System.EventHandler(this.comServerList_SelectedIndexChanged);
			// 
			// comAliasList
			// 
			this.comAliasList.Alias = "";
			this.comAliasList.Connection = null;
			this.comAliasList.Location = new System.Drawing.Point(104, 56);
			this.comAliasList.Name = "comAliasList";
			this.comAliasList.RootDirectory = null;
			this.comAliasList.Size = new System.Drawing.Size(160, 22);
			this.comAliasList.TabIndex = 1;
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(8, 8);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(88, 16);
			this.label1.TabIndex = 2;
			this.label1.Text = "Server Address";
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(8, 56);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(88, 16);
			this.label2.TabIndex = 3;
			this.label2.Text = "Database Alias";
			// 
			// txtUsername
			// 
			this.txtUsername.Location = new System.Drawing.Point(112, 96);
			this.txtUsername.Name = "txtUsername";
			this.txtUsername.Size = new System.Drawing.Size(216, 20);
			this.txtUsername.TabIndex = 1;
			this.txtUsername.Text = "";
			// 
			// lblUsername
			// 
			this.lblUsername.Location = new System.Drawing.Point(24, 96);
			this.lblUsername.Name = "lblUsername";
			this.lblUsername.Size = new System.Drawing.Size(80, 16);
			this.lblUsername.TabIndex = 0;
			this.lblUsername.Text = "&Username";
			// 
			// txtPassword
			// 
			this.txtPassword.Location = new System.Drawing.Point(112, 120);
			this.txtPassword.Name = "txtPassword";
			this.txtPassword.Size = new System.Drawing.Size(216, 20);
			this.txtPassword.TabIndex = 3;
			this.txtPassword.Text = "";
			// 
			// lblPassword
			// 
			this.lblPassword.Location = new System.Drawing.Point(24, 120);
			this.lblPassword.Name = "lblPassword";
			this.lblPassword.Size = new System.Drawing.Size(80, 16);
			this.lblPassword.TabIndex = 2;
			this.lblPassword.Text = "&Password";
			// 
			// comboBox1
			// 
			this.comboBox1.Location = new System.Drawing.Point(104, 80);
			this.comboBox1.Name = "comboBox1";
			this.comboBox1.Size = new System.Drawing.Size(160, 21);
			this.comboBox1.TabIndex = 8;
			// 
			// label5
			// 
			this.label5.Location = new System.Drawing.Point(8, 80);
			this.label5.Name = "label5";
			this.label5.Size = new System.Drawing.Size(80, 16);
			this.label5.TabIndex = 9;
			this.label5.Text = "Language";
			// 
			// popupServerProperties
			// 
			this.popupServerProperties.PopupControl = this.panServerProperties;
			this.popupServerProperties.Closed += new System.EventHandler(this.popupServerProperties_Closed);
			// 
			// panServerProperties
			// 
			this.panServerProperties.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.panServerProperties.Controls.Add(this.lblRootDirectory);
			this.panServerProperties.Controls.Add(this.comRootDirectory);
			this.panServerProperties.Controls.Add(this.comServerList);
			this.panServerProperties.Controls.Add(this.label1);
			this.panServerProperties.Controls.Add(this.label5);
			this.panServerProperties.Controls.Add(this.comboBox1);
			this.panServerProperties.Controls.Add(this.label2);
			this.panServerProperties.Controls.Add(this.comAliasList);
			this.panServerProperties.Location = new System.Drawing.Point(24, 264);
			this.panServerProperties.Name = "panServerProperties";
			this.panServerProperties.Size = new System.Drawing.Size(344, 112);
			this.panServerProperties.TabIndex = 10;
			this.panServerProperties.Visible = false;
			// 
			// lblRootDirectory
			// 
			this.lblRootDirectory.Location = new System.Drawing.Point(8, 32);
			this.lblRootDirectory.Name = "lblRootDirectory";
			this.lblRootDirectory.Size = new System.Drawing.Size(88, 23);
			this.lblRootDirectory.TabIndex = 11;
			this.lblRootDirectory.Text = "Root Directory";
			// 
			// comRootDirectory
			// 
			this.comRootDirectory.Location = new System.Drawing.Point(104, 32);
			this.comRootDirectory.Name = "comRootDirectory";
			this.comRootDirectory.Size = new System.Drawing.Size(160, 21);
			this.comRootDirectory.TabIndex = 10;
			this.comRootDirectory.Validating += new System.ComponentModel.CancelEventHandler(this.comRootDirectory_Validating);
			// 
			// lblServer
			// 
			this.lblServer.Location = new System.Drawing.Point(24, 144);
			this.lblServer.Name = "lblServer";
			this.lblServer.Size = new System.Drawing.Size(80, 16);
			this.lblServer.TabIndex = 4;
			this.lblServer.Text = "&Server";
			// 
			// horizontalLine1
			// 
			this.horizontalLine1.Location = new System.Drawing.Point(24, 176);
			this.horizontalLine1.Name = "horizontalLine1";
			this.horizontalLine1.Size = new System.Drawing.Size(304, 2);
			this.horizontalLine1.TabIndex = 13;
			// 
			// cmdOK
			// 
			this.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
			this.cmdOK.Location = new System.Drawing.Point(176, 192);
			this.cmdOK.Name = "cmdOK";
			this.cmdOK.TabIndex = 7;
			this.cmdOK.Text = "OK";
			this.cmdOK.Click += new System.EventHandler(this.cmdOK_Click);
			// 
			// cmdCancel
			// 
			this.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
			this.cmdCancel.Location = new System.Drawing.Point(256, 192);
			this.cmdCancel.Name = "cmdCancel";
			this.cmdCancel.TabIndex = 8;
			this.cmdCancel.Text = "Cancel";
			this.cmdCancel.Click += new System.EventHandler(this.cmdCancel_Click);
			// 
			// picBanner
			// 
			this.picBanner.Dock = System.Windows.Forms.DockStyle.Top;
			this.picBanner.Image = ((System.Drawing.Image)(resources.GetObject("picBanner.Image")));
			this.picBanner.Location = new System.Drawing.Point(0, 0);
			this.picBanner.Name = "picBanner";
			this.picBanner.Size = new System.Drawing.Size(354, 64);
			this.picBanner.TabIndex = 16;
			this.picBanner.TabStop = false;
			// 
			// horizontalLine2
			// 
			this.horizontalLine2.Dock = System.Windows.Forms.DockStyle.Top;
			this.horizontalLine2.Location = new System.Drawing.Point(0, 64);
			this.horizontalLine2.Name = "horizontalLine2";
			this.horizontalLine2.Size = new System.Drawing.Size(354, 2);
			this.horizontalLine2.TabIndex = 17;
			// 
			// txtInstallName
			// 
			this.txtInstallName.Location = new System.Drawing.Point(112, 168);
			this.txtInstallName.Name = "txtInstallName";
			this.txtInstallName.Size = new System.Drawing.Size(216, 20);
			this.txtInstallName.TabIndex = 20;
			this.txtInstallName.Text = "";
			// 
			// errorProvider
			// 
			this.errorProvider.ContainerControl = this;
			// 
			// LoginDialog
			// 
			this.AcceptButton = this.cmdOK;
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.CancelButton = this.cmdCancel;
			this.ClientSize = new System.Drawing.Size(354, 224);
			this.Controls.Add(this.horizontalLine2);
			this.Controls.Add(this.picBanner);
			this.Controls.Add(this.cmdCancel);
			this.Controls.Add(this.cmdOK);
			this.Controls.Add(this.horizontalLine1);
			this.Controls.Add(this.lblServer);
			this.Controls.Add(this.panServerProperties);
			this.Controls.Add(this.lblPassword);
			this.Controls.Add(this.txtPassword);
			this.Controls.Add(this.txtUsername);
			this.Controls.Add(this.lblUsername);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "LoginDialog";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "ViewPoint Login";
			this.TopMost = true;
			this.Load += new System.EventHandler(this.LoginDialog_Load);
			this.panServerProperties.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		private void comServerList_SelectedIndexChanged(object sender, System.EventArgs e)
		{

		}

		private void LoginDialog_Load(object sender, System.EventArgs e)
		{
			txtPassword.PasswordChar = '●';

				// The summary editor is built here rather than in InitializeComponent. Its "..."
				// button opens the popup holding the server panel. SetServerProperties needs the
				// editor to exist, so it is called last.
				txtServerProperties = new UltraTextEditor();
				EditorButton button = new EditorButton();
				button.Text = "...";
				this.txtServerProperties.ButtonsLeft.Add(button);	
				this.txtServerProperties.Location = new System.Drawing.Point(112, 144);
				this.txtServerProperties.ReadOnly = true;
				this.txtServerProperties.Size = new System.Drawing.Size(216, 21);
				this.txtServerProperties.TabIndex = 5;
				button.Click += new EditorButtonEventHandler(editorButton_Click);
				this.Controls.Add(this.txtServerProperties);
				SetServerProperties();
		}

		private void SetServerProperties()
		{
			if (comServerList.Text.Length > 0)
			{
				try
				{
					Uri uri = new Uri(comServerList.Text);
					txtServerProperties.Text = this.comAliasList.Alias + " @ " + uri.Host;
				}
				catch (UriFormatException)
				{
					comServerList.Text = "";
					txtServerProperties.Text = this.comAliasList.Alias + " @ (no server selected)";
				}
			}
		}

		private void editorButton_Click(object sender, EditorButtonEventArgs e)
		{
			popupServerProperties.Show();
		}

		private void popupServerProperties_Closed(object sender, System.EventArgs e)
		{
			SetServerProperties();
		}

		private void cmdCancel_Click(object sender, System.EventArgs e)
		{
			this.DialogResult = DialogResult.Cancel;
			this.Close();
		}

		private void cmdOK_Click(object sender, System.EventArgs e)
		{
			try
			{
				// The keys match those ConnectionStringProperties reads. The dialog closes with OK
				// only if Login returns normally; the caught exception types keep it open with a
				// message.
				this._connection.ConnectionString = "Server=" + comServerList.Text
					+ ";Database=" + comAliasList.Alias
					+ ";User=" + txtUsername.Text
					+ ";Password=" + txtPassword.Text;
				
				this._connection.Login();
				this.DialogResult = DialogResult.OK;
				this.Close();
			}
			catch (ELinkException ee) { ErrorHandler.ShowUserError(this, ee.Message); }
			catch (ArgumentException ae) { ErrorHandler.ShowUserError(this, ae.Message); }
			catch (System.Net.WebException we) { ErrorHandler.ShowUserError(this, we.Message); }
		}

		private void comRootDirectory_Validating(object sender, System.ComponentModel.CancelEventArgs e)
		{
			// This sets the filter only; the alias list is refilled when the server combo is
			// validated again.
			this.comAliasList.RootDirectory = this.comRootDirectory.Text;
		}

		private void comServerList_Validating(object sender, System.ComponentModel.CancelEventArgs e)
		{
			try
			{
				// This connection carries only the server key and is used just to list aliases. An
				// ArgumentException flags the combo through errorProvider, and e.Cancel is left
				// unset, so focus still moves on.
				ELinkConnection connection = new ELinkConnection("Server=" + this.comServerList.Text);
				this.comAliasList.Connection = connection;
				this.comAliasList.PopulateAliasList();
			}
			catch (ArgumentException ae)
			{
				errorProvider.SetError(this.comServerList, ae.Message);
			}
		}

		public String Username
		{
			set { txtUsername.Text = value; }
			get { return txtUsername.Text; }
		}

		public String Password
		{
			set { txtPassword.Text = value; }
			get { return txtPassword.Text; }
		}

		public String ServerName
		{
			set { comServerList.Text = value; }
			get { return comServerList.Text; }
		}

		public String Database
		{
			// Read-only here; the alias is chosen through the popup panel.
			get {return comAliasList.Alias; }
		}
	}
}
