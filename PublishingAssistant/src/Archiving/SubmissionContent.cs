using System;
using System.Collections.Generic;
using System.IO;

namespace PublishingAssistant.Archiving
{
	/// <summary>
	/// One file of a print-on-demand submission (a document of the inside, the cover, their PDFs,
	/// the cover picture or the job's backup), with what the printer needs to know of it. Kept in
	/// the submission's PODSpecs.xml (DataContractSerializer).
	/// </summary>
	public class SubmissionContent
	{
		/// <summary>The submission's folder; Submission.AddContent sets it.</summary>
		public string submissionBasePath;

		public string RelativeFileName { get; set; }
		public SubmissionContentTypeEnum ContentType { get; set; }
		public string BookId { get; set; }
		public int Order { get; set; }
		public string MD5 { get; set; }
		public long Size { get; set; }
		public int PageCount { get; set; }
		public int PageWidth { get; set; }
		public int PageHeight { get; set; }
		public double TopEdgeSpace { get; set; }
		public double InsideEdgeSpace { get; set; }
		public double BottomEdgeSpace { get; set; }
		public double OutsideEdgeSpace { get; set; }
		/// <summary>The fonts the file uses: family and style.</summary>
		public List<Tuple<string, string>> Fonts { get; set; } = new List<Tuple<string, string>>();

		public string FullFileName => Path.Combine(submissionBasePath ?? "", RelativeFileName);
		public SubmissionContentTypeEnum GetContentType => ContentType;
		public bool IsInside => ContentType == SubmissionContentTypeEnum.Inside;
		public bool IsInsidePDF => ContentType == SubmissionContentTypeEnum.InsidePDF;
		public bool IsCoverPDF => ContentType == SubmissionContentTypeEnum.CoverPDF;
		public bool IsCoverJPG => ContentType == SubmissionContentTypeEnum.CoverJPG;
		public bool IsBackup => ContentType == SubmissionContentTypeEnum.Backup;
	}
}
