/*
 * Drives the real frmTableInfo. Open sets the shared Northwind connection string and a table name,
 * shows the form and pumps pending window messages once. The tests then read its ListViews by
 * control name as rows of subitem texts. The Products test checks the name label and the lists of
 * columns, parent foreign keys, check constraints, indexes and permissions. The Categories test
 * checks the child foreign keys, a unique constraint among the indexes and a single permission
 * row.
 */
using System.Linq;
using System.Windows.Forms;
using TableInfo;
using Xunit;

namespace CSharpTests
{
	// The real frmTableInfo (under Xvfb) loaded through the SQL Server stand-in for a seed table.
	public class TableInfoFormTests
	{
		/// <summary>
		/// Find searches nested controls, and Single throws unless exactly one control has the
		/// name; a row with subitems clerk, Granted and two empty ones reads "clerk|Granted||".
		/// </summary>
		private static string[] Rows(Form form, string listView)
		{
			return ((ListView)form.Controls.Find(listView, true).Single()).Items.Cast<ListViewItem>()
				.Select(i => string.Join("|", i.SubItems.Cast<ListViewItem.ListViewSubItem>().Select(s => s.Text))).ToArray();
		}

		private static frmTableInfo Open(string tableName)
		{
			var form = new frmTableInfo();
			form.ConnectionString = TableDetailsTests.Northwind;
			form.TableName = tableName;
			form.Show();
			// The assertions rely on the lists being filled by Show itself or by the messages this
			// single DoEvents call handles.
			Application.DoEvents();
			return form;
		}

		[Fact]
		public void ShowsAllFiveTabsForProducts()
		{
			using (frmTableInfo form = Open("Northwind.Products"))
			{

				Assert.Equal("Northwind.Products", form.Controls.Find("lblTableName", true).Single().Text);
				var columns = (ListView)form.Controls.Find("ltvColumns", true).Single();
				Assert.True(columns.Items[0].Checked);
				Assert.Equal("|ProductID|int|4||Yes (1,1)|||", Rows(form, "ltvColumns")[0]);
				Assert.Equal("|UnitPrice|decimal|9 (10,2)|Yes||0.00||", Rows(form, "ltvColumns")[4]);

				Assert.Equal(new[] { "Categories   (Northwind)|CategoryID|CategoryID|FK_Products_Categories",
					"Suppliers   (Northwind)|SupplierID|SupplierID|FK_Products_Suppliers" }, Rows(form, "ltvParentFKs"));
				Assert.Equal(new[] { "`UnitPrice` >= 0||CK_Products_UnitPrice" }, Rows(form, "ltvCheckConstraints"));
				Assert.Contains("Primary Key|PRIMARY|Yes|Yes|ProductID|InnoDB", Rows(form, "ltvIndexes"));
				Assert.Contains("Index|IX_Products_Price|||UnitPrice (DESC), ProductName|InnoDB", Rows(form, "ltvIndexes"));
				Assert.Equal(new[] { "clerk|Granted|Granted|Granted||", "sa|||||Granted" }, Rows(form, "ltvPermissions"));
			}
		}

		[Fact]
		public void ReferencedTableListsItsChildren()
		{
			using (frmTableInfo form = Open("Northwind.Categories"))
			{
				Assert.Equal(new[] { "Products   (Northwind)|CategoryID|CategoryID|FK_Products_Categories" }, Rows(form, "ltvChildFKs"));
				Assert.Contains("Unique Constraint|UQ_Categories_CategoryName||Yes|CategoryName|InnoDB", Rows(form, "ltvIndexes"));
				// The seed grants clerk SELECT with the grant option (ProtectType 204).
				Assert.Equal(new[] { "clerk|Granted||||" }, Rows(form, "ltvPermissions"));
			}
		}
	}
}
