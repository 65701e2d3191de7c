namespace PublishingAssistant
{
	/// <summary>
	/// indicates the type of action the was taken during the step (e.g. adjust or place notes)
	/// </summary>
	public enum UserActionType
	{
		/// <summary>implies adjust</summary>
		Adjust = 0,
		/// <summary>Not just place notes, also frames, captions, etc.</summary>
		PlaceNotes,
		/// <summary>Whatever they did, was explictly not adjusting, so we reset the hashes</summary>
		Unspecified
	}
}
