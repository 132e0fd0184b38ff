/*
 * ConnectionString and INIFile are write-only inputs; Title, Icon and CanClose are read-only;
 * AutoRunRequested is read-write and sits beside the AutoRun call.
 */
using System.Drawing;

namespace PLLIB
{
    public interface ISnapDetails
    {
		bool AutoRunRequested{get;set;}
		
		bool CanClose{get;}
		
		string ConnectionString{set;}
		
		Image Icon{get;}
		
		string INIFile{set;}
		
		string Title{get;}

		void AutoRun();
	}
}
