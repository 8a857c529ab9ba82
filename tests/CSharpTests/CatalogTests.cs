/*
 * Tests catalog sorting in two ways. One runs the built TestSort program and expects twenty lines:
 * the first ten sorted by Name in ascending current-culture order, all distinct, and the last ten
 * sorted by Price in descending order, starting at 109.99. The other sorts the test items of the
 * two catalog subclasses declared here, one with no CatalogSort attribute and one naming a Weight
 * property. Each must throw DynamicSortException with its exact message.
 */
using System;
using System.Linq;
using Renmelia.CustAttrib.Catalog;
using Xunit;

namespace CSharpTests
{
	public class NoSortCatalog : AbstractCatalog
	{
	}

	[CatalogSort("Weight")]
	public class WeightCatalog : AbstractCatalog
	{
	}

	public class CatalogTests
	{
		/// <summary>
		/// Takes each line's value after "name: ", so "Name: Tea, Price: 4.5" gives "Tea" for Name;
		/// First throws if a line lacks the field.
		/// </summary>
		private static string[] Field(string[] lines, string name)
		{
			return lines.Select(l => l.Split(new[] { ", " }, StringSplitOptions.None)
				.First(f => f.StartsWith(name + ": ")).Substring(name.Length + 2)).ToArray();
		}

		[Fact]
		public void TestSortPrintsNameCatalogAscendingThenPriceCatalogDescending()
		{
			string[] lines = ProgramRun.Output("TestSort.exe")
				.Split(new[] { '\n' }, StringSplitOptions.RemoveEmptyEntries);
			Assert.Equal(20, lines.Length);

			string[] names = Field(lines.Take(10).ToArray(), "Name");
			Assert.Equal(names.OrderBy(n => n, StringComparer.CurrentCulture), names);
			Assert.Equal(10, names.Distinct().Count());

			double[] prices = Field(lines.Skip(10).ToArray(), "Price").Select(double.Parse).ToArray();
			Assert.Equal(prices.OrderByDescending(p => p), prices);
			Assert.Equal(109.99, prices[0]);
		}

		[Fact]
		public void SorterRejectsCatalogWithoutAttributeAndUnknownProperty()
		{
			var plain = new NoSortCatalog();
			plain.CatItems = plain.GetTestItems();
			Assert.Equal("The CatalogSortAttribute attribute was not implemented.",
				Assert.Throws<DynamicSortException>(() => plain.SortItems()).Message);

			var weight = new WeightCatalog();
			weight.CatItems = weight.GetTestItems();
			Assert.Equal("There is no property named 'Weight' for class 'Renmelia.CustAttrib.Catalog.CatalogItem'.",
				Assert.Throws<DynamicSortException>(() => weight.SortItems()).Message);
		}
	}
}
