/*
 * A single read-write bool, TraceOn, which ICast.CastXTrace passes through unchanged.
 */
namespace PLLIB
{
	public interface ITrace
	{
		bool TraceOn{get;set;}
	}
}
