using System.Security.Cryptography;
using System.Xml.Serialization;

#pragma warning disable 169
#pragma warning disable 0108
#pragma warning disable 162
#pragma warning disable 219
namespace FENLEVIO
{
	#region Fields
	public class Field
	{
		public string Name { get; set; }

		public Field(string Name)
		{
			this.Name = Name;
		}
	}
	#endregion
}
