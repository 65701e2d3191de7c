/*
 * Declares the Logos operations: launching it, checking that it is running and has the right
 * version, choosing resources and their source texts, and sending references and head words.
 */
using System.Collections.Generic;
using SIL.Scripture;

namespace Paratext.Base.LogosResources
{
	public interface ILogosAccess
	{
		void SelectResources();
		int GetLogosVersion();
		bool LaunchLogos();
		bool IsLogosRunning();
		bool IsCorrectVersion();
		List<string> GetResourcesSourceTexts(string tText);
		void SetResourcesSourceTexts(string tText, List<string> tList);
		void SendReference(VerseRef tRef);
		void SendHeadWord(string tResourceIDSet, string tWord, string tText);
		void CheckDataVersion3();
		void SaveDataVersion3();
	}
}
