namespace PLLIB
{
	/// <summary>
	/// Numbering starts at 1, so 0 is not a named option.
	/// </summary>
	public enum eCopyChildOptions
	{
		eChildrenCompulsory = 1,
		eChildrenOptional,
		eChildrenNotPossible,
		/// <summary>
		/// Further names the implementers use for the members above.
		/// </summary>
		CopyAllChildren = eChildrenCompulsory,
		eCopyChildrenAlso = eChildrenCompulsory,
		eCreateCopyFromIDInFieldX = eChildrenOptional
	}
}
