namespace PLLIB
{
	/// <summary>
	/// Numbering starts at 1. eSameParentType has the value 2.
	/// </summary>
	public enum eCopyToOption
	{
		eSameParent = 1,
		eSameParentType,
		/// <summary>
		/// Further names the implementers use for the members above.
		/// </summary>
		GroupOptions = eSameParent,
		eOneLevelDown = eSameParentType
	}
}
