/*
 * Makes the registry's InDesign feature-set setting match a requested version's region.
 * SetIdFeatureSet reads the current value through InstalledInDesignVersionFeatureSet, writes the
 * wanted value through RegistryWOW6432, and then reads it again. That write ignores access denial,
 * so a value that still differs leads to an offer to run a separate elevation program, after which
 * the write is retried. The static UserRefused flag persists across calls, so a user who declines
 * is not asked again.
 */
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;
using NetLoc;
using PtxUtils;
using PublishingAssistant.Utilities;

namespace PublishingAssistant 
{
	public static class IDRegionRegistry
	{
		/// <summary>
		/// Set only when the user answers No to the prompt. A rejected UAC prompt leaves it false,
		/// so the question can come back on a later call.
		/// </summary>
		public static bool UserRefused = false;

		public static void SetIdFeatureSet(IDApplicationVersion idVersion)
		{
			if (new InstalledInDesignVersionFeatureSet(idVersion).FeatureSet != idVersion.IDRegion)
			{
				RegistryWOW6432.SetIDRegion(idVersion);
				// Rereading is what reveals a write that was denied without an exception.
				if (new InstalledInDesignVersionFeatureSet(idVersion).FeatureSet != idVersion.IDRegion)
				{
					if (!UserRefused)
					{
						string message = string.Format(Localizer.Str("Problem encountered elevating access to InDesign's registry. You may want this computer's administrator to run the program {0}, or you should disable Publishing Assistant's Option 'Attempt to open the correct version of InDesign when a different version is open'."), Path.Combine(Application.StartupPath, "ElevateRegAccessToIndesignFoldersAndRegistry.exe"));
						Trace.TraceInformation("~~~ Administrative access to your InDesign registry must be enabled before the InDesign feature set can be changed.");
						if (MessageBox.Show(Localizer.Str("Administrative access to your InDesign registry must be enabled before the InDesign feature set can be changed. Do you want to allow this? (Your computer's administrator may be required.)"), Localizer.Str("Publishing Assistant"),
							MessageBoxButtons.YesNo) == DialogResult.Yes)
						{
							using (Process process = new Process())
							{
								process.StartInfo.FileName = Path.Combine(PathUtilities.AppPath,"ElevatePAAccessToIndesignFoldersAndRegistry.exe");
								// This parameter receives the output of the other program's stdout and stderr (if any).
								string outputPath = Path.GetTempFileName();
								// The temp file path is quoted so that a path containing spaces
								// arrives as one argument.
								process.StartInfo.Arguments = "\"" + outputPath + "\"";
								process.StartInfo.CreateNoWindow = true;
								process.StartInfo.UseShellExecute = true;
								bool rejectedUAC = false;
								try
								{
									process.Start();
									process.WaitForExit();
								}
								catch (Win32Exception e)
								{
									// Native error 1223 is treated as the user rejecting
									// elevation, and any other start failure propagates. After a
									// rejection the process never ran, so ExitCode is not read.
									if (e.NativeErrorCode != 1223)
										throw;
									rejectedUAC = true;
								}
								if (File.Exists(outputPath))
								{
									bool flag = false;
									foreach (string path in File.ReadAllLines(outputPath))
									{
										Trace.TraceInformation(">>> " + path);
										// Any output line containing "Exception" marks a failure,
										// but Trace.Fail fires only when ErrorUtils reports the
										// first occurrence.
										if (path.Contains("Exception"))
											flag = true;
									}
									if (flag && ErrorUtils.IsFirstTime())
									{
										// We don't know what was wrong but clearly an error occurred
										Trace.Fail("ElevatePAAccessToInDesignFoldersAndRegistry Exception");
									}
								}
								if (rejectedUAC)
								{
									MessageBox.Show(message, Localizer.Str("Publishing Assistant"),
										MessageBoxButtons.OK);
									Trace.TraceInformation("~~~ The user rejected the UAC request.");
								}
								else if (process.ExitCode == 0)
								{
									// The helper exited with 0, so the write is retried; its
									// result is not checked again here.
									RegistryWOW6432.SetIDRegion(idVersion);
								}
								else
								{
									MessageBox.Show(message, Localizer.Str("Publishing Assistant"),
										MessageBoxButtons.OK);
									Trace.TraceInformation("~~~ Problem encountered elevating access to InDesign's registry.");
								}
							}
						}
						else
						{
							MessageBox.Show(message, Localizer.Str("Publishing Assistant"),
								MessageBoxButtons.OK);
							Trace.TraceInformation("~~~ The user decided not to use ElevatePAAccessToInDesignFoldersAndRegistry.");
							UserRefused = true;
						}
					}
				}
			}
		}
	}

	class InstalledInDesignVersionFeatureSet
	{
		/// <summary>
		/// The value is read once at construction, so a new instance is needed to see later
		/// registry changes.
		/// </summary>
		public readonly IDRegions FeatureSet;

		public InstalledInDesignVersionFeatureSet(IDApplicationVersion idVersion)
		{
			FeatureSet = RegistryWOW6432.GetIDRegion(idVersion);
		}
	}
}
