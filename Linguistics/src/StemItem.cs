using System;
using System.Xml.Serialization;

namespace Linguistics
{
	[XmlRoot("stem")]
	public class StemItem : StringItem
	{
		#region Constructors
		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Initializes a new instance of the <see cref="StemItem"/> class.
		/// </summary>
		/// ------------------------------------------------------------------------------------
		public StemItem()
		{
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Initializes a new instance of the <see cref="StemItem"/> class.
		/// </summary>
		/// <param name="word">The word, which will be the stem.</param>
		/// ------------------------------------------------------------------------------------
		public StemItem(string word) : base(word)
		{
		}
		#endregion

		#region Overridden methods
		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Returns a <see cref="System.String"/> that represents this instance.
		/// </summary>
		/// <returns>
		/// A <see cref="System.String"/> that represents this instance.
		/// </returns>
		/// ------------------------------------------------------------------------------------
		public override string ToString()
		{
			// Hyphens on both sides mark a stem in display; ToSimpleString gives the bare text.
			return "-" + Str + "-";
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Gets an unprefixed simple string that represents this instance.
		/// </summary>
		/// <returns>An unprefixed <see cref="System.String"/> that represents this
		/// instance.
		/// </returns>
		/// ------------------------------------------------------------------------------------
		public override string ToSimpleString()
		{
			return Str;
		}
		#endregion

	}
}
