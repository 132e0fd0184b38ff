/*
 * Keeps one shared ICast in a static field; StandardModule lets Visual Basic code reach
 * ICast_definst without naming the class.
 */
using Microsoft.VisualBasic.CompilerServices;

namespace PLLIB
{
	[StandardModule]
	internal sealed class UpgradeSupport
	{
		internal static ICast ICast_definst = new ICast();
	}
	
}
