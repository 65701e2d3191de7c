/*
 * Converts numbers character by character using the substitution table of an XML number script,
 * which the constructor loads once through NumberScript.Load. Name comes from that data.
 * ConvertPageNumber applies the table only to the digit runs of a string, via
 * NumberScripts.ConvertByParts.
 */
using System.Linq;
using NetLoc;

namespace PublishingAssistant.NumberScripts
{
	public class XMLNumberScript : NumberScriptInterface
	{
		private string fileName;
		private NumberScript data;

		public XMLNumberScript(string fileName)
		{
			this.fileName = fileName;
			Load();
		}

		public string Convert(string value)
		{
			var converted = "";
			foreach(var cInput in value)
			{
				// Each character takes the first substitution whose input equals it, and an empty
				// value gives an empty result. A character with no entry stops the whole
				// conversion with an exception that carries both English and localized text.
				var subst = data.Substitutions.FirstOrDefault(x => x.Input == cInput.ToString());
				if (subst == null)
				{
					var englishMsg = $"The {data.Name} number script needs to contain a substitution for \"{cInput}\".";
					var localizedMsg = string.Format(Localizer.Str("The {0} number script needs to contain a substitution for \"{1}\"."),
						data.Name, cInput);
					throw new InvalidPADataException(englishMsg, localizedMsg);
				}
				converted += subst.Output;
			}
			return converted;
		}

		/// <summary>Like Convert, but a character without a substitution is kept as it is.</summary>
		public string SafeConvert(string value) =>
			string.Concat(value.Select(c => data.Substitutions.FirstOrDefault(x => x.Input == c.ToString())?.Output ?? c.ToString()));

		public string ConvertByParts(string value)
		{
			return NumberScripts.ConvertByParts(value, this);
		}

		void Load()
		{
			data = NumberScript.Load(fileName);
		}

		public string Name
		{
			get { return data.Name; }
		}

		public string ConvertPageNumber(string number)
		{
			return ConvertByParts(number);
		}
	}
}
