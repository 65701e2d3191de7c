namespace PublishingAssistant
{
	/// <summary>
	/// Method for laygin out footnotes 
	/// </summary>
	public enum NoteFrameStylesEnum
	{
		/// <summary>
		/// Explicit values from one, so zero is not a valid style and an unset field matches none.
		/// </summary>
		Nf1ColPageWide = 1,
		Nf2ColPageWide = 2,
		NfInsideCol = 3,
		NfOutsideCol = 4,
		NfLeftCol = 5,
		NfRightCol = 6
	}
}
