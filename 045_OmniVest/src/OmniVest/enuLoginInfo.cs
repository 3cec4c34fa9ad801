namespace OmniVest
{
	/// <summary>
	/// Login Type enum
	/// </summary>
	public enum enuLoginInfo : int
	{
		/// <summary>
		/// Values are explicit; enuBoth = 2 is its own code, not a bitwise combination of the other
		/// two.
		/// </summary>
		enuDalrizaID = 0,
		enuPassword = 1,
		enuBoth = 2,
	}
}
