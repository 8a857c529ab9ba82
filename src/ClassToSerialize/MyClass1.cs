using System;
using System.Data.SqlClient;
using System.Xml.Serialization;

// let's create a serializable class
// THIS HAS TO BE SERIALIZABLE!!!!
namespace ClassToSerialize
{
	/// <summary>
	/// Marks the type for binary serialization, which copies the private fields.
	/// </summary>
	[Serializable]
	public class MyClass1
	{
		private string m_name;
		private DateTime m_dateofbirth;

		/// <summary>
		/// XmlSerializer requires a public parameterless constructor to create instances when
		/// loading.
		/// </summary>
		public MyClass1()
		{
		}

		public string Name
		{
			get {return m_name;}
			set {m_name = value;}
		}

		public DateTime DateOfBirth
		{
			get {return m_dateofbirth;}
			set {m_dateofbirth = value;}
		}
	}
}
