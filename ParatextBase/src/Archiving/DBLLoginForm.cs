using System;
using System.Windows.Forms;
using NetLoc;
using Newtonsoft.Json.Linq;
using Paratext.Base.CommonForms;
using Paratext.Data;

namespace Paratext.Base.Archiving
{
	/// <summary>
	/// Logs the user in with the DBL, asking for the password, so that later requests can carry
	/// the token the DBL hands out.
	/// </summary>
	public static class DBLLoginForm
	{
		/// <summary>
		/// Makes sure the user holds a token: when there is none, asks for the password and logs
		/// in.
		/// </summary>
		/// <returns>false when the user cancels or the DBL refuses or can't be reached</returns>
		public static bool CheckLoginAndSetAuthTokens(DBLUser user)
		{
			if (user.JwtAuthToken != null)
				return true;
			string password = InputBoxForm.Show(null,
				string.Format(Localizer.Str("Enter the DBL password of {0}"), user.Username));
			if (password == null)
				return false;
			try
			{
				var client = new RESTClient(InternetAccess.DBLApiServer, ApplicationProduct.DefaultVersion);
				string result = client.Post(new RESTClient.CgiCallOptions { UnsafeTraceField = "password" },
					"api/auth/login", "email", user.Username, "password", password);
				user.JwtAuthToken = JsonServices.GetString(JObject.Parse(result), "token");
				return user.JwtAuthToken != null;
			}
			catch (CannotConnectException)
			{
				MessageBox.Show(Localizer.Str("Unable to connect to DBL."), Localizer.Str("DBL Login"));
			}
			catch (HttpException e)
			{
				MessageBox.Show(Localizer.Str("DBL login failed") + ": " + e.Message, Localizer.Str("DBL Login"));
			}
			return false;
		}
	}
}
