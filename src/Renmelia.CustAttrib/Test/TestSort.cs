/*
 * Console driver that fills a name-sorted catalog and a price-sorted catalog with the ten test
 * items, sorts each one, and prints the ID, name and price of every item.
 */
using System;
using Renmelia.CustAttrib.Catalog;
namespace Renmelia.CustAttrib.Test
{
	public class TestSort
	{
		public TestSort()
		{
		}
		public static void Main(String[] args) 
		{ 
			TestSort tester = new TestSort();
			// The name-sorted catalog runs first, then the price-sorted one in descending order.
			tester.TestNameCatalog();
			tester.TestPriceCatalog();
		}
		public void TestNameCatalog()
		{
			try
			{
				NameCatalog ncat = new NameCatalog();
				ncat.CatItems = ncat.GetTestItems();
				ncat.SortItems();
				foreach(CatalogItem item in ncat.CatItems)
					Console.WriteLine("ID: " + item.ItemID + ", Name: " + item.Name + ", Price: " + item.Price);
			}
			catch (DynamicSortException dse)
			{
				// Only DynamicSortException is caught here; any other exception leaves Main.
				Console.WriteLine("ERROR: " + dse.Message);
			}
			// Waits for Enter after each listing, so the program pauses twice before it exits.
			Console.ReadLine();
		}
		public void TestPriceCatalog()
		{
			try
			{
				PriceCatalog pcat = new PriceCatalog();
				pcat.CatItems = pcat.GetTestItems();
				pcat.SortItems();
				foreach(CatalogItem item in pcat.CatItems)
					Console.WriteLine("ID: " + item.ItemID + ", Name: " + item.Name + ", Price: " + item.Price);
			}
			catch (DynamicSortException dse)
			{
				Console.WriteLine("ERROR: " + dse.Message);
			}
			Console.ReadLine();
		}
	}
}
