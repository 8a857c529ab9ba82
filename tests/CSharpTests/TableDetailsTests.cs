/*
 * Checks SQLTableDetails against the Northwind seed. GetTableList must return schema owners that
 * include Northwind but not information_schema, and exactly three base tables in that schema.
 * GetTableDetails for Northwind.Products must fill its column, foreign key, check constraint,
 * index and permission tables with the seed's values. A wrong password must surface as
 * SqlException 18456 with the login-failed message. The connection string is shared with
 * TableInfoFormTests.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using TableInfoData;
using Xunit;

namespace CSharpTests
{
	// TableInfoData through the SQL Server stand-in of stubs/ and the seed's Northwind (stubs/start.sh).
	public class TableDetailsTests
	{
		/// <summary>
		/// String.Replace is ordinal and case-sensitive, so the wrong-password test changes only
		/// the lowercase password text and leaves the capitalized catalog name as it is.
		/// </summary>
		public const string Northwind = "Data Source=(local);Initial Catalog=Northwind;User ID=sa;Password=northwind";

		/// <summary>
		/// Reads one column of every row as text, by ordinal when given an int and by name
		/// otherwise; any other argument type makes the string cast throw.
		/// </summary>
		private static string[] Column(DataTable table, object column)
		{
			return table.Rows.Cast<DataRow>().Select(r => (column is int ? r[(int)column] : r[(string)column]).ToString()).ToArray();
		}

		[Fact]
		public void GetTableListGivesOwnersAndBaseTables()
		{
			DataSet list = new SQLTableDetails().GetTableList(Northwind);
			// MariaDB shows every login a few performance_schema tables; information_schema stays out.
			Assert.Contains("Northwind", Column(list.Tables["TableOwners"], "Table_Schema"));
			Assert.DoesNotContain("information_schema", Column(list.Tables["TableOwners"], "Table_Schema"), StringComparer.OrdinalIgnoreCase);
			Assert.Equal(new[] { "Categories", "Products", "Suppliers" }, list.Tables["TableList"].Select("Table_Schema = 'Northwind'")
				.Select(r => (string)r["Table_Name"]).OrderBy(n => n));
		}

		[Fact]
		public void GetTableDetailsDescribesTheTable()
		{
			DataSet details = new SQLTableDetails().GetTableDetails(Northwind, "Northwind.Products");

			DataRow[] columns = details.Tables["TableColumns"].Select();
			Assert.Equal("ProductID", columns[0]["col_name"]);
			Assert.Equal(4, columns[0]["col_flags"]);
			Assert.Equal(true, columns[0]["col_identity"]);
			Assert.Equal(0, columns[1]["col_flags"]);
			Assert.Equal(false, columns[1]["col_null"]);
			DataRow price = columns.Single(c => (string)c["col_name"] == "UnitPrice");
			// Length, precision and scale are joined into one string so that a single assertion
			// checks all three.
			Assert.Equal("9 10 2", price["col_len"] + " " + price["col_prec"] + " " + price["col_scale"]);
			Assert.Equal(DBNull.Value, columns[1]["col_prec"]);

			DataTable keys = details.Tables["TableFKs"];
			Assert.Equal(new[] { "Categories", "Suppliers" }, Column(keys, "PK_Table"));
			Assert.Equal(new[] { "CategoryID", "SupplierID" }, Column(keys, 4));
			Assert.Equal(DBNull.Value, keys.Rows[0][5]);
			Assert.Equal("FK_Products_Categories", keys.Rows[0]["Constraint"]);

			DataRow check = details.Tables["TableCheckConstraints"].Rows.Cast<DataRow>().Single();
			Assert.Equal("CK_Products_UnitPrice", check[0]);
			Assert.Equal(0, check[3]);

			DataRow[] indexes = details.Tables["TableIndexes"].Select();
			Assert.Equal(2 | 16 | 2048, indexes[0]["status"]);
			DataRow byPrice = indexes.Single(i => (string)i["name"] == "IX_Products_Price");
			Assert.Equal("UnitPrice ProductName", byPrice[4] + " " + byPrice[5]);
			Assert.Equal(1, byPrice["Descending"]);

			DataTable grants = details.Tables["TablePermissions"];
			// Each grant row is compared as its first column, user name and ProtectType joined by
			// spaces, in the order GetTableDetails returns them.
			Assert.Equal(new[] { "193 clerk 205", "195 clerk 205", "197 clerk 205", "26 sa 205" },
				grants.Rows.Cast<DataRow>().Select(r => r[0] + " " + r["username"] + " " + r["ProtectType"]));
		}

		[Fact]
		public void WrongPasswordIsALoginError()
		{
			var ex = Assert.Throws<SqlException>(() =>
				new SQLTableDetails().GetTableList(Northwind.Replace("northwind", "wrong")));
			Assert.Equal(18456, ex.Number);
			Assert.StartsWith("Login failed for user 'sa'.", ex.Message);
		}
	}
}
