/*
 * Holds the list of files that make up one print submission, each typed by
 * SubmissionContentTypeEnum, and persists itself as PODSpecs.xml through DataContractSerializer.
 * AddContent enforces one file per content type, except for the types in multipleContentTypes. The
 * page-size and edge-space getters measure the Inside contents. ScalingFactor compares those
 * measurements with a dependent submission that is loaded from a sibling POD_ folder under
 * JobPath. Completeness, compliance and MD5 helpers support deciding whether the submission can be
 * sent.
 */
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;
using System.Xml;
using PtxUtils;

namespace PublishingAssistant.Archiving
{
	public class Submission
	{
		/// <summary>
		/// Only these types may hold several entries; AddContent replaces every earlier entry of
		/// any other type.
		/// </summary>
		private readonly SubmissionContentTypeEnum[] multipleContentTypes =
		{
			SubmissionContentTypeEnum.InvalidPDF,
			SubmissionContentTypeEnum.Inside,
		};

		private bool isCompliant = true;

		public Submission() { }

		public Submission(string basePath) : this(basePath, null) { }

		/// <param name="basePath">base path for documents in this submission</param>
		/// <param name="job">if job is not null we extract the Job folder</param>
		public Submission(string basePath, Job job)
		{
			BasePath = basePath;
			if (!Directory.Exists(BasePath) && !string.IsNullOrEmpty(BasePath))
			{
				Directory.CreateDirectory(BasePath);
			}
			if (job != null)
			{
				JobPath = job.JobDirectory;
			}
			Contents = new List<SubmissionContent>();
		}

		/// <summary>
		/// Create a new contents entry and add it to the list
		/// </summary>
		public void AddContent(SubmissionContent content)
		{
			//Check if a content already exists with the same filename
			var existingContent = Contents.FirstOrDefault(x => x.RelativeFileName.EndsWith(content.RelativeFileName, System.StringComparison.OrdinalIgnoreCase));
			// Matching is a case-insensitive suffix test, so adding "Inside.pdf" replaces an
			// existing "Job/Inside.pdf".
			if (existingContent != null)
			{
				//If so, remove it
				Contents.Remove(existingContent);
			}
			//If contenttype not listed within multipleContentTypes, remove existing contents within the contentType
			if (!multipleContentTypes.Contains(content.GetContentType))
			{
				var existingContents = GetContentsByType(content.GetContentType);
				if (existingContents.Count > 0)
				{
					foreach (var existingContent2 in existingContents)
					{
						//Remove existing content
						Contents.Remove(existingContent2);
					}
				}
			}
			// Stamps the owning base path on the content before it joins the list.
			content.submissionBasePath = BasePath;
			Contents.Add(content);
		}

		/// <summary>
		/// Create multiple new contents entries and add it to the list
		/// </summary>
		public void AddContents(List<SubmissionContent> contentsValue)
		{
			foreach (var content in contentsValue)
			{
				AddContent(content);
			}
		}

		public SubmissionContent GetContentByType(SubmissionContentTypeEnum submissionContentType)
		{
			return Contents.FirstOrDefault(submissionContent => submissionContent.GetContentType == submissionContentType);
		}

		public List<SubmissionContent> GetContentsByType(SubmissionContentTypeEnum submissionContentType)
		{
			return Contents.Where(submissionContent => submissionContent.GetContentType == submissionContentType).ToList();
		}

		public Size GetInsidePageSize
		{
			get
			{
				// Uses the first Inside content; with none, GetContentByType returns null and this
				// getter throws.
				return new Size(
					GetContentByType(SubmissionContentTypeEnum.Inside).PageWidth,
					GetContentByType(SubmissionContentTypeEnum.Inside).PageHeight
				);
			}
		}

		public double[] GetMinimumInsideEdgeSpace
		{
			get
			{
				// Each side starts at 1000 and keeps the smallest value over all Inside contents.
				// For example, top spaces of 36 and 24 give 24. With no Inside content all four
				// stay 1000.
				var minimumEdgeSpaces = new[] { 1000d, 1000d, 1000d, 1000d }; // top, inside, bottom, outside
				foreach (var s in GetContentsByType(SubmissionContentTypeEnum.Inside))
				{
					if (minimumEdgeSpaces[0] > s.TopEdgeSpace)
					{
						minimumEdgeSpaces[0] = s.TopEdgeSpace;
					}
					if (minimumEdgeSpaces[1] > s.InsideEdgeSpace)
					{
						minimumEdgeSpaces[1] = s.InsideEdgeSpace;
					}
					if (minimumEdgeSpaces[2] > s.BottomEdgeSpace)
					{
						minimumEdgeSpaces[2] = s.BottomEdgeSpace;
					}
					if (minimumEdgeSpaces[3] > s.OutsideEdgeSpace)
					{
						minimumEdgeSpaces[3] = s.OutsideEdgeSpace;
					}
				}

				return minimumEdgeSpaces;
			}
		}

		public bool IsCompleteSubmission
		{
			get
			{
				// Complete means at least one content of each of these six types.
				return GetContentsByType(SubmissionContentTypeEnum.Inside).Count > 0 &&
				       GetContentsByType(SubmissionContentTypeEnum.Cover).Count > 0 &&
				       GetContentsByType(SubmissionContentTypeEnum.InsidePDF).Count > 0 &&
				       GetContentsByType(SubmissionContentTypeEnum.CoverPDF).Count > 0 &&
				       GetContentsByType(SubmissionContentTypeEnum.CoverJPG).Count > 0 &&
				       GetContentsByType(SubmissionContentTypeEnum.Backup).Count > 0;
			}
		}

		public bool ForceCompliance { get; set; }

		public bool IsCompliant
		{
			// ForceCompliance overrides a stored false, so setting IsCompliant to false still
			// reads true while forcing is on.
			get { return isCompliant || ForceCompliance; }
			set { isCompliant = value; }
		}

		public bool Submitted { get; set; }

		/// <summary>
		/// Sendable when there is no dependency, or the dependent submission has already been sent.
		/// </summary>
		public bool Submittable => DependentSubmissionName == null || DependentSubmission.Submitted;

		public string DependentSubmissionName { get; set; }

		public Submission DependentSubmission
		{
			get
			{
				if (DependentSubmissionName != null)
				{
					// Reads the dependent's PODSpecs.xml from disk on every access, so repeated
					// reads each deserialize a new copy.
					return DeserializeSubmission(Path.Combine(JobPath, $"POD_{DependentSubmissionName}", "PODSpecs.xml"));
				}

				return null;
			}
		}

		public double ScalingFactor
		{
			get
			{
				if (DependentSubmissionName == null)
				{
					return 1.0;    // unity scaling for inside content
				}

				// The dependent submission's inside layout is the source and this one is the
				// target of the scaling calculation.
				var source = DependentSubmission;
				var sourcePageSize = source.GetInsidePageSize;
				var targetPageSize = GetInsidePageSize;
				var sourceSpaces = source.GetMinimumInsideEdgeSpace;
				var targetSpaces = GetMinimumInsideEdgeSpace;

				return PODCalculator.CalculateScalingFactor(
						sourcePageSize,
						targetPageSize,
						sourceSpaces,
						targetSpaces);
			}
		}

		public List<SubmissionContent> Contents { get; set; }
		public string BasePath { get; set; }
		public string JobPath { get; set; }


		public int TotalInsidePages => Contents.Where((p) => p.IsInside)
			.Sum(p => p.PageCount);

		/// <summary>
		/// Drops the first four characters of the folder name, so ".../POD_A5" gives "A5";
		/// DependentSubmission rebuilds the folder from this form.
		/// </summary>
		public string Name => Path.GetFileName(BasePath).Substring("POD_".Length);


		private void SerializeSubmission(string filename)
		{
			var submissionSerializer = new DataContractSerializer(typeof(Submission));

			// Output is indented XML, and the writer is closed after the object is written.
			var writer = XmlWriter.Create(filename, new XmlWriterSettings { Indent = true });
			submissionSerializer.WriteObject(writer, this);
			writer.Close();
		}

		// serialize the xml version of the submission to basepath/PODSpecs.xml
		public void SerializeSubmission() => SerializeSubmission(Path.Combine(BasePath, "PODSpecs.xml"));

		public List<System.Tuple<string, string>> ConsolidateFontList()
		{
			var consolidatedFontList = new List<System.Tuple<string, string>>();
			foreach (var content in Contents)
			{
				// Fonts are gathered from Inside contents and from any .indd file.
				if (content.IsInside || content.RelativeFileName.EndsWith(".indd", System.StringComparison.OrdinalIgnoreCase))
				{
					foreach (var fontInfo in content.Fonts)
					{
						// Pairs are compared on both items, and the first occurrence keeps its
						// position.
						if (!consolidatedFontList.Exists((t) => t.Item1 == fontInfo.Item1 && t.Item2 == fontInfo.Item2))
						{
							consolidatedFontList.Add(fontInfo);
						}
					}
				}
			}

			return consolidatedFontList;
		}

		public static Submission DeserializeSubmission(string filename)
		{
			if (!File.Exists(filename))
			{
				return null;
			}

			var submissionSerializer = new DataContractSerializer(typeof(Submission));
			using (var reader = XmlReader.Create(filename))
			{
				return (Submission)submissionSerializer.ReadObject(reader);
			}
		}

		public string GetInsidePDFPath()
		{
			return Path.Combine(BasePath, "Inside.pdf");
		}

		public void CleanupSubmission()
		{
			// Loops over a copy so that removing entries does not disturb the enumeration. Entries
			// whose file is missing or whose current MD5 differs from the stored one are dropped.
			foreach (var content in Contents.ToArray())
			{
				if (!File.Exists(content.FullFileName) || content.MD5 != Paratext.Data.FileUtils.CalculateFileMD5(content.FullFileName))
				{
					Contents.Remove(content);
				}
			}
		}

		public string GetMD5OfType(SubmissionContentTypeEnum contentType)
		{
			var contentList = GetContentsByType(contentType);
			string hashes = "";
			// MD5 strings are joined in ascending Order, so the combined hash depends on that
			// sequence.
			foreach (var c in contentList.OrderBy((s) => s.Order))
				hashes += c.MD5;
			// Returns "" when there are no contents of the type or every MD5 is empty; otherwise
			// it returns the hex hash of the joined string.
			return contentList.Count == 0 || hashes.Length == 0
				? ""
				: StringUtils.FindHashHex(hashes);
		}
	}
}
