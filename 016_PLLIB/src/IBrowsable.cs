using System;
using ADOR;

namespace PLLIB
{
	/// <summary>
	/// A cursor over a set of items. BOF and EOF mark the ends, and the Move methods step through
	/// it.
	/// </summary>
	public interface IBrowsable
	{
		
		bool BOF{get;}
		
		IBrowsable Children{get;}

		/// <summary>
		/// The indexer is exposed to COM and Visual Basic under the default name Item.
		/// </summary>
		Object this[String Name]{get;}
		
		bool EOF{get;}
		
		int ID{get;}

		int Level{get;set;}

		String Name{get;}

		bool NoData{get;}

		IBrowsable Parent{get;set;}

		/// <summary>
		/// The underlying ADO recordset the cursor reads from.
		/// </summary>
		Recordset RawData{get;}

		String TypeKEY{get;}

		String TypeName{get;}
		
		void MoveFirst();
		
		void MoveLast();
		
		void MoveNext();
		
		void MovePrevious();
		
		void Refresh();
		
		/// <summary>
		/// Returns false when no item has the given ID.
		/// </summary>
		bool SSeek(int ID);
	}
}
