/*
 * Shows the structure of one database table on five tabs: columns, check constraints, foreign
 * keys, indexes and permissions. The caller sets ConnectionString and TableName, then shows the
 * form. Load fetches one DataSet through SQLTableDetails and passes it to each loader in turn, and
 * each loader fills its own list view from a named DataTable. GetFKColumns and GetIndexColumns
 * turn runs of positional key columns into comma-separated text. Power supplies the bit masks that
 * mark descending index keys.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Data;
using System.Data.SqlClient;
using TableInfoData;

namespace TableInfo
{
	/// <summary>
	/// The fields below are created and laid out in InitializeComponent. The loaders only add items
	/// to the list views.
	/// </summary>
	public class frmTableInfo : System.Windows.Forms.Form
	{
		private System.Windows.Forms.TabPage tabColumns;
		private System.Windows.Forms.ColumnHeader PKFlag;
		private System.Windows.Forms.ColumnHeader ColumnName;
		private System.Windows.Forms.ColumnHeader DataType;
		private System.Windows.Forms.ColumnHeader ColumnSize;
		private System.Windows.Forms.ColumnHeader Nullable;
		private System.Windows.Forms.ColumnHeader Identity;
		private System.Windows.Forms.ColumnHeader ColumnDefault;
		private System.Windows.Forms.TabControl tabTableInfo;
		private System.Windows.Forms.TabPage tabForeignKeys;
		private System.Windows.Forms.TabPage tabConstraints;
		private System.Windows.Forms.TabPage tabIndexes;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.ListView ltvCheckConstraints;
		private System.Windows.Forms.ColumnHeader ConstraintText;
		private System.Windows.Forms.ColumnHeader ConstraintDisabled;
		private System.Windows.Forms.ColumnHeader ConstraintName;
		private System.Windows.Forms.ColumnHeader IndexType;
		private System.Windows.Forms.ColumnHeader IndexName;
		private System.Windows.Forms.ColumnHeader Clustered;
		private System.Windows.Forms.ColumnHeader IndexKeys;
		private System.Windows.Forms.ColumnHeader Unique;
		private System.Windows.Forms.ColumnHeader Filegroup;
		private System.Windows.Forms.ListView ltvIndexes;
		private System.Windows.Forms.ColumnHeader Rule;
		private System.Windows.Forms.ColumnHeader DBDefault;
		private System.Windows.Forms.ListView ltvParentFKs;
		private System.Windows.Forms.ColumnHeader ParentTable;
		private System.Windows.Forms.ColumnHeader LocalColumns;
		private System.Windows.Forms.ColumnHeader ParentTableColumns;
		private System.Windows.Forms.ColumnHeader FKName;
		private System.Windows.Forms.ListView ltvChildFKs;
		private System.Windows.Forms.ColumnHeader ChildTable;
		private System.Windows.Forms.ColumnHeader ChildLocalColumns;
		private System.Windows.Forms.ColumnHeader ChildTableColumns;
		private System.Windows.Forms.ColumnHeader ChildFKName;
		private System.Windows.Forms.Panel pnlParentTables;
		private System.Windows.Forms.Panel pnlChildTables;
		private System.Windows.Forms.Label lblTableName;
		private System.Windows.Forms.TabPage tabPermissions;
		private System.Windows.Forms.ListView ltvPermissions;
		private System.Windows.Forms.ColumnHeader User;
		private System.Windows.Forms.ColumnHeader SelectPrivilege;
		private System.Windows.Forms.ColumnHeader InsertPrivilege;
		private System.Windows.Forms.ColumnHeader UpdatePrivilege;
		private System.Windows.Forms.ColumnHeader DeletePrivilege;
		private System.Windows.Forms.ColumnHeader DRIPrivilege;
		private System.Windows.Forms.ListView ltvColumns;
		/// <summary>
		/// This is write-only. The value is stored and handed unchanged to GetTableDetails when the
		/// form loads, and it stays empty if never set.
		/// </summary>
		public string ConnectionString
		{
			set
			{
				_ConnectionString = value;
			}
		}
		/// <summary>
		/// Accepts a plain or owner-qualified name such as "dbo.Orders". The full name goes to the
		/// data call and the label, and the short name is used for the foreign key split.
		/// </summary>
		public string TableName
		{
			set
			{
				_TableName = value;
				// Drops everything up to and including the first dot, so "dbo.Orders" becomes
				// "Orders". With no dot, IndexOf gives -1 and the whole name is kept. Must be set
				// before Load, because the foreign key split compares against this value.
				_ShortTableName = _TableName.Substring(_TableName.IndexOf(".") + 1, _TableName.Length - _TableName.IndexOf(".") - 1);
				// The label is created in InitializeComponent, which the constructor runs, so this
				// setter works any time after construction.
				lblTableName.Text = _TableName;
			}
		}

		/// <summary>
		/// Stays null unless designer components are added, which is why Dispose checks it before
		/// disposing.
		/// </summary>
		private System.ComponentModel.Container components = null;
		private string _ConnectionString = "";
		private string _TableName = "";
		/// <summary>
		/// Compared with each foreign key row's PK_Table to decide whether this table is the
		/// referencing or the referenced side.
		/// </summary>
		private string _ShortTableName = "";

		#region CONSTRUCTOR & DESTRUCTOR

		public frmTableInfo()
		{
			InitializeComponent();
		}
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
		#endregion CONSTRUCTOR & DESTRUCTOR

		#region Windows Form Designer generated code
		/// <summary>
		/// Column headers are added in the same order as the loaders add sub-items, so the two must
		/// change together. CheckBoxes on ltvColumns is what gives each column row its "PK" tick
		/// box.
		/// </summary>
		private void InitializeComponent()
		{
			this.tabTableInfo = new System.Windows.Forms.TabControl();
			this.tabColumns = new System.Windows.Forms.TabPage();
			this.ltvColumns = new System.Windows.Forms.ListView();
			this.PKFlag = new System.Windows.Forms.ColumnHeader();
			this.ColumnName = new System.Windows.Forms.ColumnHeader();
			this.DataType = new System.Windows.Forms.ColumnHeader();
			this.ColumnSize = new System.Windows.Forms.ColumnHeader();
			this.Nullable = new System.Windows.Forms.ColumnHeader();
			this.Identity = new System.Windows.Forms.ColumnHeader();
			this.ColumnDefault = new System.Windows.Forms.ColumnHeader();
			this.Rule = new System.Windows.Forms.ColumnHeader();
			this.DBDefault = new System.Windows.Forms.ColumnHeader();
			this.tabConstraints = new System.Windows.Forms.TabPage();
			this.label3 = new System.Windows.Forms.Label();
			this.ltvCheckConstraints = new System.Windows.Forms.ListView();
			this.ConstraintText = new System.Windows.Forms.ColumnHeader();
			this.ConstraintDisabled = new System.Windows.Forms.ColumnHeader();
			this.ConstraintName = new System.Windows.Forms.ColumnHeader();
			this.tabForeignKeys = new System.Windows.Forms.TabPage();
			this.pnlChildTables = new System.Windows.Forms.Panel();
			this.ltvChildFKs = new System.Windows.Forms.ListView();
			this.ChildTable = new System.Windows.Forms.ColumnHeader();
			this.ChildLocalColumns = new System.Windows.Forms.ColumnHeader();
			this.ChildTableColumns = new System.Windows.Forms.ColumnHeader();
			this.ChildFKName = new System.Windows.Forms.ColumnHeader();
			this.pnlParentTables = new System.Windows.Forms.Panel();
			this.ltvParentFKs = new System.Windows.Forms.ListView();
			this.ParentTable = new System.Windows.Forms.ColumnHeader();
			this.LocalColumns = new System.Windows.Forms.ColumnHeader();
			this.ParentTableColumns = new System.Windows.Forms.ColumnHeader();
			this.FKName = new System.Windows.Forms.ColumnHeader();
			this.tabIndexes = new System.Windows.Forms.TabPage();
			this.ltvIndexes = new System.Windows.Forms.ListView();
			this.IndexType = new System.Windows.Forms.ColumnHeader();
			this.IndexName = new System.Windows.Forms.ColumnHeader();
			this.Clustered = new System.Windows.Forms.ColumnHeader();
			this.Unique = new System.Windows.Forms.ColumnHeader();
			this.IndexKeys = new System.Windows.Forms.ColumnHeader();
			this.Filegroup = new System.Windows.Forms.ColumnHeader();
			this.tabPermissions = new System.Windows.Forms.TabPage();
			this.ltvPermissions = new System.Windows.Forms.ListView();
			this.User = new System.Windows.Forms.ColumnHeader();
			this.SelectPrivilege = new System.Windows.Forms.ColumnHeader();
			this.InsertPrivilege = new System.Windows.Forms.ColumnHeader();
			this.UpdatePrivilege = new System.Windows.Forms.ColumnHeader();
			this.DeletePrivilege = new System.Windows.Forms.ColumnHeader();
			this.DRIPrivilege = new System.Windows.Forms.ColumnHeader();
			this.lblTableName = new System.Windows.Forms.Label();
			this.tabTableInfo.SuspendLayout();
			this.tabColumns.SuspendLayout();
			this.tabConstraints.SuspendLayout();
			this.tabForeignKeys.SuspendLayout();
			this.pnlChildTables.SuspendLayout();
			this.pnlParentTables.SuspendLayout();
			this.tabIndexes.SuspendLayout();
			this.tabPermissions.SuspendLayout();
			this.SuspendLayout();
			// 
			// tabTableInfo
			// 
			this.tabTableInfo.Anchor = ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right;
			this.tabTableInfo.Controls.AddRange(new System.Windows.Forms.Control[] {
																					   this.tabColumns,
																					   this.tabConstraints,
																					   this.tabForeignKeys,
																					   this.tabIndexes,
																					   this.tabPermissions});
			this.tabTableInfo.Location = new System.Drawing.Point(5, 29);
			this.tabTableInfo.Name = "tabTableInfo";
			this.tabTableInfo.SelectedIndex = 0;
			this.tabTableInfo.Size = new System.Drawing.Size(595, 342);
			this.tabTableInfo.TabIndex = 2;
			// 
			// tabColumns
			// 
			this.tabColumns.Controls.AddRange(new System.Windows.Forms.Control[] {
																					 this.ltvColumns});
			this.tabColumns.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.tabColumns.Location = new System.Drawing.Point(4, 22);
			this.tabColumns.Name = "tabColumns";
			this.tabColumns.Size = new System.Drawing.Size(587, 316);
			this.tabColumns.TabIndex = 0;
			this.tabColumns.Text = "Columns";
			// 
			// ltvColumns
			// 
			this.ltvColumns.Anchor = ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right;
			this.ltvColumns.CheckBoxes = true;
			this.ltvColumns.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
																						 this.PKFlag,
																						 this.ColumnName,
																						 this.DataType,
																						 this.ColumnSize,
																						 this.Nullable,
																						 this.Identity,
																						 this.ColumnDefault,
																						 this.Rule,
																						 this.DBDefault});
			this.ltvColumns.GridLines = true;
			this.ltvColumns.Location = new System.Drawing.Point(14, 13);
			this.ltvColumns.MultiSelect = false;
			this.ltvColumns.Name = "ltvColumns";
			this.ltvColumns.Size = new System.Drawing.Size(552, 289);
			this.ltvColumns.TabIndex = 2;
			this.ltvColumns.View = System.Windows.Forms.View.Details;
			// 
			// PKFlag
			// 
			this.PKFlag.Text = "PK";
			this.PKFlag.Width = 26;
			// 
			// ColumnName
			// 
			this.ColumnName.Text = "Name";
			this.ColumnName.Width = 140;
			// 
			// DataType
			// 
			this.DataType.Text = "DataType";
			this.DataType.Width = 75;
			// 
			// ColumnSize
			// 
			this.ColumnSize.Text = "Size (Precision,Scale)";
			this.ColumnSize.Width = 50;
			// 
			// Nullable
			// 
			this.Nullable.Text = "Nullable";
			this.Nullable.Width = 50;
			// 
			// Identity
			// 
			this.Identity.Text = "Identity";
			// 
			// ColumnDefault
			// 
			this.ColumnDefault.Text = "Column Default";
			this.ColumnDefault.Width = 110;
			// 
			// Rule
			// 
			this.Rule.Text = "Rule";
			this.Rule.Width = 90;
			// 
			// DBDefault
			// 
			this.DBDefault.Text = "Bound Default";
			this.DBDefault.Width = 90;
			// 
			// tabConstraints
			// 
			this.tabConstraints.Controls.AddRange(new System.Windows.Forms.Control[] {
																						 this.label3,
																						 this.ltvCheckConstraints});
			this.tabConstraints.Location = new System.Drawing.Point(4, 22);
			this.tabConstraints.Name = "tabConstraints";
			this.tabConstraints.Size = new System.Drawing.Size(587, 316);
			this.tabConstraints.TabIndex = 2;
			this.tabConstraints.Text = "Constraints";
			// 
			// label3
			// 
			this.label3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.label3.Location = new System.Drawing.Point(18, 14);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(144, 12);
			this.label3.TabIndex = 3;
			this.label3.Text = "Check Constraints";
			// 
			// ltvCheckConstraints
			// 
			this.ltvCheckConstraints.Anchor = ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right;
			this.ltvCheckConstraints.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
																								  this.ConstraintText,
																								  this.ConstraintDisabled,
																								  this.ConstraintName});
			this.ltvCheckConstraints.FullRowSelect = true;
			this.ltvCheckConstraints.GridLines = true;
			this.ltvCheckConstraints.Location = new System.Drawing.Point(13, 36);
			this.ltvCheckConstraints.Name = "ltvCheckConstraints";
			this.ltvCheckConstraints.Size = new System.Drawing.Size(560, 274);
			this.ltvCheckConstraints.TabIndex = 2;
			this.ltvCheckConstraints.View = System.Windows.Forms.View.Details;
			// 
			// ConstraintText
			// 
			this.ConstraintText.Text = "Constraint Text";
			this.ConstraintText.Width = 300;
			// 
			// ConstraintDisabled
			// 
			this.ConstraintDisabled.Text = "Disabled";
			// 
			// ConstraintName
			// 
			this.ConstraintName.Text = "Constraint Name";
			this.ConstraintName.Width = 196;
			// 
			// tabForeignKeys
			// 
			this.tabForeignKeys.Controls.AddRange(new System.Windows.Forms.Control[] {
																						 this.pnlChildTables,
																						 this.pnlParentTables});
			this.tabForeignKeys.Location = new System.Drawing.Point(4, 22);
			this.tabForeignKeys.Name = "tabForeignKeys";
			this.tabForeignKeys.Size = new System.Drawing.Size(587, 316);
			this.tabForeignKeys.TabIndex = 1;
			this.tabForeignKeys.Text = "Foreign Keys";
			// 
			// pnlChildTables
			// 
			this.pnlChildTables.Anchor = ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right;
			this.pnlChildTables.Controls.AddRange(new System.Windows.Forms.Control[] {
																						 this.ltvChildFKs});
			this.pnlChildTables.Location = new System.Drawing.Point(8, 192);
			this.pnlChildTables.Name = "pnlChildTables";
			this.pnlChildTables.Size = new System.Drawing.Size(576, 118);
			this.pnlChildTables.TabIndex = 8;
			// 
			// ltvChildFKs
			// 
			this.ltvChildFKs.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
																						   this.ChildTable,
																						   this.ChildLocalColumns,
																						   this.ChildTableColumns,
																						   this.ChildFKName});
			this.ltvChildFKs.Dock = System.Windows.Forms.DockStyle.Fill;
			this.ltvChildFKs.FullRowSelect = true;
			this.ltvChildFKs.GridLines = true;
			this.ltvChildFKs.Name = "ltvChildFKs";
			this.ltvChildFKs.Size = new System.Drawing.Size(576, 118);
			this.ltvChildFKs.TabIndex = 6;
			this.ltvChildFKs.View = System.Windows.Forms.View.Details;
			// 
			// ChildTable
			// 
			this.ChildTable.Text = "Child Table";
			this.ChildTable.Width = 130;
			// 
			// ChildLocalColumns
			// 
			this.ChildLocalColumns.Text = "Local Columns";
			this.ChildLocalColumns.Width = 160;
			// 
			// ChildTableColumns
			// 
			this.ChildTableColumns.Text = "Child Table Columns";
			this.ChildTableColumns.Width = 160;
			// 
			// ChildFKName
			// 
			this.ChildFKName.Text = "FK Name";
			this.ChildFKName.Width = 105;
			// 
			// pnlParentTables
			// 
			this.pnlParentTables.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.pnlParentTables.Controls.AddRange(new System.Windows.Forms.Control[] {
																						  this.ltvParentFKs});
			this.pnlParentTables.Location = new System.Drawing.Point(8, 8);
			this.pnlParentTables.Name = "pnlParentTables";
			this.pnlParentTables.Size = new System.Drawing.Size(576, 176);
			this.pnlParentTables.TabIndex = 5;
			// 
			// ltvParentFKs
			// 
			this.ltvParentFKs.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
																						   this.ParentTable,
																						   this.LocalColumns,
																						   this.ParentTableColumns,
																						   this.FKName});
			this.ltvParentFKs.Dock = System.Windows.Forms.DockStyle.Fill;
			this.ltvParentFKs.FullRowSelect = true;
			this.ltvParentFKs.GridLines = true;
			this.ltvParentFKs.Name = "ltvParentFKs";
			this.ltvParentFKs.Size = new System.Drawing.Size(576, 176);
			this.ltvParentFKs.TabIndex = 1;
			this.ltvParentFKs.View = System.Windows.Forms.View.Details;
			// 
			// ParentTable
			// 
			this.ParentTable.Text = "Parent Table";
			this.ParentTable.Width = 130;
			// 
			// LocalColumns
			// 
			this.LocalColumns.Text = "Local Columns";
			this.LocalColumns.Width = 160;
			// 
			// ParentTableColumns
			// 
			this.ParentTableColumns.Text = "Parent Table Columns";
			this.ParentTableColumns.Width = 160;
			// 
			// FKName
			// 
			this.FKName.Text = "FK Name";
			this.FKName.Width = 105;
			// 
			// tabIndexes
			// 
			this.tabIndexes.Controls.AddRange(new System.Windows.Forms.Control[] {
																					 this.ltvIndexes});
			this.tabIndexes.Location = new System.Drawing.Point(4, 22);
			this.tabIndexes.Name = "tabIndexes";
			this.tabIndexes.Size = new System.Drawing.Size(587, 316);
			this.tabIndexes.TabIndex = 3;
			this.tabIndexes.Text = "Indexes";
			// 
			// ltvIndexes
			// 
			this.ltvIndexes.Anchor = ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right;
			this.ltvIndexes.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
																						 this.IndexType,
																						 this.IndexName,
																						 this.Clustered,
																						 this.Unique,
																						 this.IndexKeys,
																						 this.Filegroup});
			this.ltvIndexes.FullRowSelect = true;
			this.ltvIndexes.GridLines = true;
			this.ltvIndexes.Location = new System.Drawing.Point(9, 16);
			this.ltvIndexes.Name = "ltvIndexes";
			this.ltvIndexes.Size = new System.Drawing.Size(574, 286);
			this.ltvIndexes.TabIndex = 1;
			this.ltvIndexes.View = System.Windows.Forms.View.Details;
			// 
			// IndexType
			// 
			this.IndexType.Text = "Index Type";
			this.IndexType.Width = 90;
			// 
			// IndexName
			// 
			this.IndexName.Text = "Index Name";
			this.IndexName.Width = 120;
			// 
			// Clustered
			// 
			this.Clustered.Text = "Clustered";
			this.Clustered.Width = 56;
			// 
			// Unique
			// 
			this.Unique.Text = "Unique";
			this.Unique.Width = 46;
			// 
			// IndexKeys
			// 
			this.IndexKeys.Text = "Index Keys";
			this.IndexKeys.Width = 200;
			// 
			// Filegroup
			// 
			this.Filegroup.Text = "Filegroup";
			this.Filegroup.Width = 70;
			// 
			// tabPermissions
			// 
			this.tabPermissions.Controls.AddRange(new System.Windows.Forms.Control[] {
																						 this.ltvPermissions});
			this.tabPermissions.Location = new System.Drawing.Point(4, 22);
			this.tabPermissions.Name = "tabPermissions";
			this.tabPermissions.Size = new System.Drawing.Size(587, 316);
			this.tabPermissions.TabIndex = 4;
			this.tabPermissions.Text = "Permissions";
			// 
			// ltvPermissions
			// 
			this.ltvPermissions.Anchor = ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right;
			this.ltvPermissions.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
																							 this.User,
																							 this.SelectPrivilege,
																							 this.InsertPrivilege,
																							 this.UpdatePrivilege,
																							 this.DeletePrivilege,
																							 this.DRIPrivilege});
			this.ltvPermissions.FullRowSelect = true;
			this.ltvPermissions.GridLines = true;
			this.ltvPermissions.Location = new System.Drawing.Point(6, 15);
			this.ltvPermissions.Name = "ltvPermissions";
			this.ltvPermissions.Size = new System.Drawing.Size(574, 286);
			this.ltvPermissions.TabIndex = 2;
			this.ltvPermissions.View = System.Windows.Forms.View.Details;
			// 
			// User
			// 
			this.User.Text = "User/Role/Public Role";
			this.User.Width = 170;
			// 
			// SelectPrivilege
			// 
			this.SelectPrivilege.Text = "SELECT";
			this.SelectPrivilege.Width = 80;
			// 
			// InsertPrivilege
			// 
			this.InsertPrivilege.Text = "INSERT";
			this.InsertPrivilege.Width = 80;
			// 
			// UpdatePrivilege
			// 
			this.UpdatePrivilege.Text = "UPDATE";
			this.UpdatePrivilege.Width = 80;
			// 
			// DeletePrivilege
			// 
			this.DeletePrivilege.Text = "DELETE";
			this.DeletePrivilege.Width = 80;
			// 
			// DRIPrivilege
			// 
			this.DRIPrivilege.Text = "DRI";
			this.DRIPrivilege.Width = 80;
			// 
			// lblTableName
			// 
			this.lblTableName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.lblTableName.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.lblTableName.Location = new System.Drawing.Point(12, 8);
			this.lblTableName.Name = "lblTableName";
			this.lblTableName.Size = new System.Drawing.Size(556, 16);
			this.lblTableName.TabIndex = 3;
			// 
			// frmTableInfo
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(608, 373);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.lblTableName,
																		  this.tabTableInfo});
			this.MinimumSize = new System.Drawing.Size(500, 400);
			this.Name = "frmTableInfo";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
			this.Load += new System.EventHandler(this.frmTableInfo_Load);
			this.tabTableInfo.ResumeLayout(false);
			this.tabColumns.ResumeLayout(false);
			this.tabConstraints.ResumeLayout(false);
			this.tabForeignKeys.ResumeLayout(false);
			this.pnlChildTables.ResumeLayout(false);
			this.pnlParentTables.ResumeLayout(false);
			this.tabIndexes.ResumeLayout(false);
			this.tabPermissions.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		#region Form Events

		#region TABLE INFO
		/// <summary>
		/// Runs once when the form is first shown. By then TableName and ConnectionString must
		/// already hold their final values.
		/// </summary>
		private void frmTableInfo_Load(object sender, System.EventArgs e)
		{
			SQLTableDetails objSQLInfo = new SQLTableDetails();
			// Each loader indexes its table by name, and a table missing from the DataSet makes
			// .Rows throw.
			DataSet objDS = objSQLInfo.GetTableDetails(_ConnectionString, _TableName);

			LoadTableColumns(objDS);
			LoadTableForeignKeys(objDS);
			LoadTableConstraints(objDS);
			LoadTableIndexes(objDS);
			LoadTablePermissions(objDS);
		}

		/// <summary>
		/// Setting NewValue back to CurrentValue cancels every user click on a check box.
		/// </summary>
		private void ltvColumns_ItemCheck(object sender, ItemCheckEventArgs e)
		{
			e.NewValue = e.CurrentValue;
		}
		#endregion TABLE INFO

		#endregion Form Events

		#region private void LoadTableColumns(DataSet objDS)
		/// <summary>
		/// Builds one list row per table column. The sub-items are added strictly in header order:
		/// PK, Name, DataType, Size, Nullable, Identity, Column Default, Rule, Bound Default.
		/// </summary>
		private void LoadTableColumns(DataSet objDS)
		{
			ListViewItem lvi;
			string DataType;
			foreach (DataRow dr in objDS.Tables["TableColumns"].Rows) 
			{
				// The first cell is left empty so the PK column shows only the check box.
				lvi = new ListViewItem("");
				lvi.SubItems.Add(dr["col_name"].ToString());
				
				// A col_flags value of 4 or more ticks the row's check box, which sits under the
				// "PK" header.
				if ((int) dr["col_flags"] >= 4) 
				{
					lvi.Checked = true;
					// SubItems[0] is the item's own first cell, so the colour applies to the empty
					// PK cell.
					lvi.SubItems[0].ForeColor = Color.Blue;
				}

				lvi.SubItems.Add(dr["col_typename"].ToString());
				// With no precision, the size is the length alone, for example "50" for a
				// varchar(50).
				if (dr["col_prec"] == DBNull.Value)
				{
					lvi.SubItems.Add(dr["col_len"].ToString());
				}
				else 
				{
					DataType = dr["col_basetypename"].ToString();
					// Precision and scale are appended only for base types other than the int
					// family, real and float. For example, len 9, prec 18 and scale 2 gives "9
					// (18,2)".
					if (!DataType.EndsWith("int") & DataType != "real" & DataType != "float")
					{
						lvi.SubItems.Add(dr["col_len"].ToString() + " (" +
							dr["col_prec"].ToString() + "," + dr["col_scale"].ToString() + ")");
					}
					else
					{
						lvi.SubItems.Add(dr["col_len"].ToString());
					}
				}
				// col_null and col_identity are cast straight to bool, so these columns must hold
				// a boolean value.
				lvi.SubItems.Add((bool)dr["col_null"] ? "Yes" : "");
				if ((bool) dr["col_identity"])
				{
					// For example, seed 1 and increment 1 gives "Yes (1,1)".
					lvi.SubItems.Add("Yes (" + dr["col_seed"].ToString() + "," + dr["col_increment"].ToString() + ")");
				}
				else
				{
					lvi.SubItems.Add("");
				}
				// The remaining three cells fill Column Default, Rule and Bound Default. An empty
				// source value leaves the cell blank.
				lvi.SubItems.Add(dr["text"].ToString());
				lvi.SubItems.Add(dr["col_rulname"].ToString());
				lvi.SubItems.Add(dr["col_defname"].ToString());

				ltvColumns.Items.Add(lvi);
			}
			// Attached only once filling is done. From then on every click is reverted, so the
			// check boxes are read-only.
			ltvColumns.ItemCheck += new ItemCheckEventHandler(this.ltvColumns_ItemCheck);
		}
		#endregion private void LoadTableColumns(DataSet objDS)

		#region private void LoadTableForeignKeys(DataSet objDS)
		/// <summary>
		/// Sorts each foreign key row into one of two lists, depending on which side of the key
		/// this table is on. Columns 4 to 19 hold one side's key columns and 20 to 35 the other's,
		/// as read by GetFKColumns.
		/// </summary>
		private void LoadTableForeignKeys(DataSet objDS)
		{
			ListViewItem lvi;
			ListView lv;

			foreach (DataRow dr in objDS.Tables["TableFKs"].Rows) 
			{
				// If PK_Table differs from this table's short name, this table holds the key, so
				// the row goes to the parent list. Otherwise the table is the one referenced, and
				// the two column ranges are swapped so "Local Columns" still lists this table's
				// columns.
				if (dr["PK_Table"].ToString() != _ShortTableName)
				{
					// The owner follows the table name in parentheses, for example "Customers
					// (dbo)".
					lvi = new ListViewItem(dr["PK_Table"].ToString() + "   (" + dr["PK_Table_Owner"].ToString() + ")");
					lv = ltvParentFKs;
					lvi.SubItems.Add(GetFKColumns(dr, 4));			// Local FK Columns
					lvi.SubItems.Add(GetFKColumns(dr, 20));	// Parent Table Columns
				}
				else
				{
					lvi = new ListViewItem(dr["FK_Table"].ToString() + "   (" + dr["FK_Table_Owner"].ToString() + ")");
					lv = ltvChildFKs;
					lvi.SubItems.Add(GetFKColumns(dr, 20));
					lvi.SubItems.Add(GetFKColumns(dr, 4));
				}
				// The constraint name fills the last cell in both lists.
				lvi.SubItems.Add(dr["Constraint"].ToString());
				lv.Items.Add(lvi);
			}
		}
		#endregion private void LoadTableForeignKeys(DataSet objDS)

		#region private void LoadTableConstraints(DataSet objDS)
		/// <summary>
		/// Fills the check-constraint list with one row per constraint.
		/// </summary>
		private void LoadTableConstraints(DataSet objDS)
		{
			ListViewItem lvi;

			foreach (DataRow dr in objDS.Tables["TableCheckConstraints"].Rows) 
			{
				lvi = new ListViewItem(dr[1].ToString());
				// Columns are read by position: 1 is the text, 0 is the name, and 3 equal to 1
				// marks the constraint as disabled.
				lvi.SubItems.Add((int)dr[3] == 1 ? "Yes" : "");
				lvi.SubItems.Add(dr[0].ToString());
				ltvCheckConstraints.Items.Add(lvi);
			}
		}
		#endregion private void LoadTableConstraints(DataSet objDS)
		
		#region private void LoadTableIndexes(DataSet objDS)
		/// <summary>
		/// Maps each index row's status bits to a type label, the Clustered and Unique flags, the
		/// key list and the filegroup.
		/// </summary>
		private void LoadTableIndexes(DataSet objDS)
		{
			ListViewItem lvi;

			foreach (DataRow dr in objDS.Tables["TableIndexes"].Rows) 
			{
				string strType;

				// 2048 is tested before 4096, so an index with both bits set is shown as "Primary
				// Key".
				if (((int) dr["status"] & 2048) > 0)
				{
					strType = "Primary Key";
				}
				else if (((int) dr["status"] & 4096) > 0)
				{
					strType = "Unique Constraint";
				}
				else
				{
					strType = "Index";
				}

				lvi = new ListViewItem(strType);
				lvi.SubItems.Add(dr["name"].ToString());

				// Bit 16 fills the Clustered column and bit 2 fills the Unique column, matching
				// the header order.
				lvi.SubItems.Add(((int)dr["status"] & 16) > 0 ? "Yes" : "");
				lvi.SubItems.Add(((int)dr["status"] & 2) > 0 ? "Yes" : "");
				lvi.SubItems.Add(GetIndexColumns(dr));  
				// SEGNAME fills the Filegroup column.
				lvi.SubItems.Add(dr["SEGNAME"].ToString());
  
				ltvIndexes.Items.Add(lvi);
			}
		}
		#endregion private void LoadTableIndexes(DataSet objDS)

		#region private void LoadTablePermissions(DataSet objDS)
		/// <summary>
		/// Builds one row per user or role, with a cell per privilege that shows "Granted",
		/// "Denied" or blank.
		/// </summary>
		private void LoadTablePermissions(DataSet objDS)
		{
			ListViewItem lvi = new ListViewItem();
			string User = "";
			// Six cells, one for each permission header. Only element 0 changes between users, so
			// each new row starts with blank privilege cells.
			string[] strArray = {"", "", "", "", "", ""};

			foreach (DataRow dr in objDS.Tables["TablePermissions"].Rows) 
			{
				// Rows must arrive grouped by username. A new item is added each time the name
				// changes, and the following rows fill that item's cells. Each new item starts
				// from strArray, so only the user cell is filled and every privilege cell begins
				// blank.
				if (User != dr["username"].ToString())
				{
					User = dr["username"].ToString();
					strArray[0] = User;
					lvi = new ListViewItem(strArray);
					ltvPermissions.Items.Add(lvi);
				}
				// Column 0 holds the action code, read by position. Each action writes only its
				// own cell, so a later row for the same user and action overwrites the earlier
				// text.
				if ((int) dr[0] == 193)  // SELECT
				{
					// ProtectType 206 is a DENY; 205 is a grant and 204 a grant with the grant option.
					if ((int) dr["ProtectType"] != 206)
					{
						lvi.SubItems[1].Text = "Granted";
					}
					else
					{
						lvi.SubItems[1].Text = "Denied";
					}
				}
				if ((int) dr[0] == 195)  // INSERT
				{
					if ((int) dr["ProtectType"] != 206)
					{
						lvi.SubItems[2].Text = "Granted";
					}
					else
					{
						lvi.SubItems[2].Text = "Denied";
					}
				}
				if ((int) dr[0] == 197)  // UPDATE
				{
					if ((int) dr["ProtectType"] != 206)
					{
						lvi.SubItems[3].Text = "Granted";
					}
					else
					{
						lvi.SubItems[3].Text = "Denied";
					}					
				}
				if ((int) dr[0] == 196)  // DELETE
				{
					if ((int) dr["ProtectType"] != 206)
					{
						lvi.SubItems[4].Text = "Granted";
					}
					else
					{
						lvi.SubItems[4].Text = "Denied";
					}					
				}
				if ((int) dr[0] == 26)  // DRI
				{
					if ((int) dr["ProtectType"] != 206)
					{
						lvi.SubItems[5].Text = "Granted";
					}
					else
					{
						lvi.SubItems[5].Text = "Denied";
					}					
				}
			}
		}
		#endregion private void LoadTablePermissions(DataSet objDS)

		#region private string GetFKColumns(DataRow dr, int FirstColumnIndex)
		/// <summary>
		/// Returns an empty string when the first column read is already DBNull.
		/// </summary>
		private string GetFKColumns(DataRow dr, int FirstColumnIndex)
		{
			int index = FirstColumnIndex;
			string strFK = "";
			// Reads consecutive columns starting at FirstColumnIndex until the first DBNull, at
			// most 16 of them, and joins them with ", ". Callers pass 4 for the referencing
			// table's columns and 20 for the referenced table's columns.
			while (dr[index] != DBNull.Value & index < FirstColumnIndex + 16)
			{
				// The first value is taken without a separator. For example, keys OrderID then
				// LineNo build "OrderID", then "OrderID, LineNo".
				if (strFK == "") 
				{
					strFK = dr[index++].ToString();
				}
				else
				{
					strFK = strFK + ", " + dr[index++].ToString();
				}
			}
			return strFK;
		}
		#endregion private string GetFKColumns(DataRow dr, int FirstColumnIndex)

		#region private string GetIndexColumns(DataRow dr)
		/// <summary>
		/// Joins the index key names held in columns 4 onward, marking descending keys when the row
		/// carries a Descending value.
		/// </summary>
		private string GetIndexColumns(DataRow dr)
		{
			// index stays fixed at the first key position, and arrayIndex walks forward from it,
			// so arrayIndex - index is the key's zero-based number.
			int index = 4;
			int arrayIndex = index;
			string strIX = "";
			int intIXOption;
			bool FlagExists = true;
			// If the row has no usable int "Descending" value, the lookup throws, and keys are
			// listed without DESC markers.
			try
			{
				int intDesc = (int) dr["Descending"];
			}
			catch 
			{
				FlagExists = false;
			}
			// Stops at the first DBNull or after 16 keys, which means positions 4 through 19.
			while (dr[arrayIndex] != DBNull.Value & arrayIndex < index + 16)
			{
				// Descending is a bit mask with bit k for the k-th key column, which sits at
				// position 4 + k. The third key (position 6) tests mask 4.
				intIXOption = Power(2, arrayIndex-index);
				if (strIX == "") 
				{
					if (FlagExists)
					{
						// For example, with Descending 5 and keys A, B and C, the masks are 1, 2
						// and 4, giving "A (DESC), B, C (desc)".
						if ((intIXOption & (int)dr["Descending"]) > 0)
						{
							strIX = dr[arrayIndex++].ToString() + " (DESC)";
						}
						else
						{
							strIX = dr[arrayIndex++].ToString();
						}
					}
					else 
					{
						strIX = dr[arrayIndex++].ToString();
					}
				}
				else
				{
					if (FlagExists)
					{
						if ((intIXOption & (int)dr["Descending"]) > 0)
						{
							strIX = strIX + ", " + dr[arrayIndex++].ToString() + " (desc)";
						}
						else
						{
							strIX = strIX + ", " + dr[arrayIndex++].ToString();
						}
					}
					else
					{
						strIX = strIX + ", " + dr[arrayIndex++].ToString();
					}
				}
			}
			return strIX;
		}
		#endregion private string GetIndexColumns(DataRow dr)

		#region  private int Power(int intInput, int Power)
		/// <summary>
		/// Raises intInput to Power by repeated multiplication. A Power of zero or less returns 1,
		/// and here the exponent never exceeds 15.
		/// </summary>
		private int Power(int intInput, int Power)
		{
			// Starting at 1 means an exponent of 0 gives 1, which is the mask for the first key.
			int intRetVal = 1;
			for (int intPower = 1;intPower <= Power; intPower++)
			{
				intRetVal = intRetVal * intInput;
			}
			return intRetVal;
		}
		#endregion  private int Power(int intInput, int Power)
	}
}
