/*
 * SmallIcon comes as a System.Drawing Icon, while LargeIcon and Preview come as OLE StdPicture.
 */
using System.Drawing;
using stdole;

namespace PLLIB
{
	public interface IDisplay
	{
		Icon SmallIcon{get;}
		
		StdPicture LargeIcon{get;}
		
		StdPicture Preview{get;}
	}
}
