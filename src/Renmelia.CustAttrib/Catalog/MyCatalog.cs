/*
 * Sorts an array of catalog items in place, by a property and direction named in an attribute on
 * the catalog's class. A catalog subclass carries CatalogSortAttribute. SortItems hands the
 * catalog to DynamicSorter, which reads that attribute by reflection, checks that the property
 * exists on the first item, and quick-sorts the array, reading the property from the items at each
 * comparison. Descending order comes from sorting ascending and then reversing the array. CatItems
 * must be assigned before SortItems is called.
 */
using System;
using System.Collections;
using System.Reflection;
namespace Renmelia.CustAttrib.Catalog 
{
abstract public class AbstractCatalog 
{
	/// <summary>
	/// The getter returns this same array, so DynamicSorter rearranges the catalog's own items in
	/// place.
	/// </summary>
	private CatalogItem [] catItems;

	public CatalogItem[] CatItems
	{
		get
		{
			return(catItems);
		}
		set
		{
			catItems = value;
		}
	}

	/// <summary>
	/// CatItems must already hold the items, and the concrete subclass must carry
	/// CatalogSortAttribute, or a DynamicSortException is thrown.
	/// </summary>
	public void SortItems()
	{
		DynamicSorter ds = new DynamicSorter();
		ds.SortCatalog(this);
	}

	/// <summary>
	/// Builds ten new items with IDs 1 to 10 but does not store them; callers assign the result to
	/// CatItems. Belt and socks share the price 22.99, so a Price sort contains a tie.
	/// </summary>
	public CatalogItem[] GetTestItems()
		{
			CatalogItem [] items;
			items = new CatalogItem[10];
			for(int i=0; i<10; i++)
				items[i] = new CatalogItem();

			items[0].ItemID = 1;
			items[0].Name = "Leather Belt";
			items[0].Description = "Fine grain brown leather";
			items[0].Price = 22.99;

			items[1].ItemID = 2;
			items[1].Name = "Blue Jeans";
			items[1].Description = "Acid washed for that 80's look";
			items[1].Price = 35.50;

			items[2].ItemID = 3;
			items[2].Name = "Capri Pants";
			items[2].Description = "Strong enough for men, made for women";
			items[2].Price = 65.00;

			items[3].ItemID = 4;
			items[3].Name = "Athletic Socks";
			items[3].Description = "Socks with athletic stripes";
			items[3].Price = 22.99;

			items[4].ItemID = 5;
			items[4].Name = "Speedo Bathing Suit";
			items[4].Description = "Only for the brave";
			items[4].Price = 24.89;

			items[5].ItemID = 6;
			items[5].Name = "Hiking Shorts";
			items[5].Description = "Fifty pockets for gadgets";
			items[5].Price = 17.99;

			items[6].ItemID = 7;
			items[6].Name = "Golf Shirt";
			items[6].Description = "Made of 100% cotton.";
			items[6].Price = 55.00;

			items[7].ItemID = 8;
			items[7].Name = "T-Shirt";
			items[7].Description = "Available in white, black, and green";
			items[7].Price = 9.99;

			items[8].ItemID = 9;
			items[8].Name = "Tank-Top";
			items[8].Description = "Impress your first date with this fine shirt";
			items[8].Price = 7.50;

			items[9].ItemID = 10;
			items[9].Name = "Pirate Blouse";
			items[9].Description = "Look like a swashbucling pirate in this ruffly shirt";
			items[9].Price = 109.99;

			return(items);
		}
}

[Serializable]
public class CatalogItem 
{
	private string strName;

	public string Name
	{
		get
		{
			return(strName);
		}
		set
		{
			strName = value;
		}
	}

	private string strDesc;

	public string Description
	{
		get
		{
			return(strDesc);
		}
		set
		{
			strDesc = value;
		}
	}

	private int intItemID;

	public int ItemID
	{
		get
		{
			return(intItemID);
		}
		set
		{
			intItemID = value;
		}
	}

	private double dblPrice;

	public double Price
	{
		get
		{
			return(dblPrice);
		}
		set
		{
			dblPrice = value;
		}
	}

	/// <summary>
	/// Puts each field on its own indented line, and the text ends with a newline.
	/// </summary>
	public override string ToString()
	{
		string output;

		output = "CatalogItem: " + 
				"\n   ItemID: "   + intItemID + 
				"\n   Name: "     + strName + 
				"\n   Description: " + strDesc + 
				"\n   Price: "    + dblPrice + "\n";

		return(output);
	}
}

/// <summary>
/// One attribute per class or struct; DynamicSorter uses only the first one found.
/// </summary>
[AttributeUsage(AttributeTargets.Class | AttributeTargets.Struct,AllowMultiple=false)]


public class CatalogSortAttribute : System.Attribute
{

	private bool sortAscending;

	public bool SortAscending
	{
		get
		{
			return(sortAscending);
		}
		set
		{
			sortAscending = value;
		}
	}
	private string sortProperty;

	public string SortProperty
	{
		get
		{
			return(sortProperty);
		}
		set
		{
			sortProperty = value;
		}
	}
	/// <summary>
	/// With no arguments the sort is by Name, ascending.
	/// </summary>
	public CatalogSortAttribute()
	{
		this.sortProperty = "Name";
		this.sortAscending = true;
	}

	/// <summary>
	/// Ascending unless the named argument SortAscending=false overrides it, as on PriceCatalog.
	/// </summary>
	public CatalogSortAttribute(string sortproperty)
	{
	this.sortProperty = sortproperty;
	this.sortAscending = true;
	}


}

public class DynamicSorter
{
	private System.Collections.Comparer comparer;

	public DynamicSorter()
	{
		// Comparer.Default orders values through IComparable, so the sort property's type must
		// implement it, as string and double do; strings compare under the current culture.
		comparer = System.Collections.Comparer.Default;
	}

	public void SortCatalog(AbstractCatalog catalog)
	{
		Type ctype = catalog.GetType();
		// With inherit false, only an attribute declared directly on the concrete catalog class
		// counts.
		CatalogSortAttribute [] attribs = (CatalogSortAttribute[])ctype.GetCustomAttributes(typeof(CatalogSortAttribute),false);
		if (attribs.Length<1)
			throw new DynamicSortException("The CatalogSortAttribute attribute was not implemented.");
		CatalogItem [] catalogitems = catalog.CatItems; 
		// Checking the property on the first item turns an unknown SortProperty name into a
		// DynamicSortException with a readable message before sorting starts.
		ValidateMethodCall(catalogitems[0],attribs[0].SortProperty);
		
		QuickSort(catalogitems, 0, catalogitems.Length-1,attribs[0].SortProperty);
		// For PriceCatalog the ascending order ends with Capri Pants (65.00) and then Pirate
		// Blouse (109.99), so reversing puts Pirate Blouse first.
		if (attribs[0].SortAscending == false)
			System.Array.Reverse(catalogitems);
	}
	private void QuickSort(object[] objArr, int intAbsBegin, int intAbsEnd, string propName) {
		int up_index   = intAbsBegin;
		int low_index  = intAbsEnd;
		   
		// sort the low and high sub-lists
		if ( intAbsEnd > intAbsBegin) {   
			// The pivot value is read once, from the middle element: begin 0 and end 9 give index
			// 4.
			object objMiddle = GetObjectValue(objArr[(intAbsBegin + intAbsEnd)/2],propName);
			// split the list at the boundary point
			while( up_index <= low_index ) {      
				// Both scans move inward until they find an element not below the pivot (left) and
				// one not above it (right). Swapping that pair moves smaller values to the left.
				while( up_index < intAbsEnd && (comparer.Compare(GetObjectValue(objArr[up_index],propName),objMiddle) <0))
					up_index++;
				// find the bottom split point
				while( low_index > intAbsBegin &&(comparer.Compare(GetObjectValue(objArr[low_index],propName),objMiddle) >0))
					low_index--; 
			
				// if the up pointer has not passed the low pointer, swap
				if( up_index <= low_index ) {
					Swap(objArr, up_index, low_index);
					// move up pointer up by one
					up_index++; 
					// move low pointer down by one
					low_index--; 
				}
				if (intAbsBegin < low_index)
					QuickSort(objArr,intAbsBegin, low_index,propName);
		        if (up_index < intAbsEnd) 
					QuickSort(objArr,up_index, intAbsEnd,propName);
		    }
		}
	}
	private void Swap(object[] objArrIn, int i, int j) {
		object o;
		o = objArrIn[i];
		objArrIn[i] = objArrIn[j];
		objArrIn[j] = o;
	}
	/// <summary>
	/// Looks up the public property by exact name on the object's runtime type on every call, so
	/// each comparison costs a reflection lookup.
	/// </summary>
	public object GetObjectValue(object obj, string propName)
	{
		PropertyInfo prop = obj.GetType().GetProperty(propName);
		return (prop.GetValue(obj,null));
	}
	private void ValidateMethodCall(object objTest, string propName)
	{
		PropertyInfo prop = objTest.GetType().GetProperty(propName);
		if (prop == null)
			throw new DynamicSortException("There is no property named '" + propName + "' for class '" + objTest.GetType().ToString() + "'.");
	}
}
public class DynamicSortException : System.Exception
{
	private string strErrorMsg;

	public DynamicSortException(string strMsg)
	{
		this.strErrorMsg = strMsg;
	}

	/// <summary>
	/// Overridden because the constructor does not pass the text to the base Exception; the text is
	/// kept only in strErrorMsg.
	/// </summary>
	public override string Message
	{
		get
		{
			return(strErrorMsg);
		}
	}
}
[ CatalogSort(SortProperty="Name", SortAscending=true) ]

public class NameCatalog : AbstractCatalog
{
	public NameCatalog()
	{
	}
}

/// <summary>
/// The positional argument sets SortProperty, and the named argument makes the order descending.
/// </summary>
[ CatalogSort("Price", SortAscending=false) ]

public class PriceCatalog : AbstractCatalog
{
	public PriceCatalog()
	{
	}
}

}
