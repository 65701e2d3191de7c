/*
 * Checks how the comment manager places note threads on the verses a view shows, how the shared
 * annotation source turns those threads into styled annotations and raises its change event on
 * save, and how one note is copied into several projects. SetUp makes a fresh test project TST
 * with five verses of Ruth, and TearDown disposes it. Notes are built with Note and handed to the
 * manager, which each test fetches for its project through Get.
 */
using System.Collections.Generic;
using System.Linq;
using System.Xml;
using Linguistics.Tests;
using NUnit.Framework;
using Paratext.Data;
using Paratext.Data.ProjectComments;
using Paratext.InternalShared.ProjectComments;
using Paratext.InternalShared.ScriptureEditor;
using SIL.Scripture;

namespace ParatextInternalShared.Tests
{
	[TestFixture]
	public class CommentTests
	{
		private TestProjects projects;
		private ScrText scrText;

		[SetUp]
		public void SetUp()
		{
			projects = new TestProjects();
			// Ruth gets five verses here, and the tests refer to them as RUT 1:1 to RUT 1:5.
			scrText = projects.Add("TST", "en", "", TestProjects.Book("RUT", "one", "two", "three", "four", "five"));
		}

		[TearDown]
		public void TearDown() => projects.Dispose();

		/// <summary>
		/// Parses with the project's versification, the same one Note gives each comment, so
		/// references built here compare equal to the ones on the notes.
		/// </summary>
		private VerseRef Ref(string text) => new VerseRef(text, scrText.Settings.Versification);

		private List<VerseRef> Refs(params string[] texts) => texts.Select(Ref).ToList();

		private static Comment Note(ScrText project, string thread, string verse, NoteStatus status = NoteStatus.Todo, NoteType type = NoteType.Normal, string text = "note")
		{
			// The contents are read, changed and assigned back rather than only edited in place,
			// so the new paragraph reaches the comment through its setter.
			var comment = new Comment(project.Settings.Versification) { Thread = thread, VerseRefStr = verse, Status = status, Type = type };
			XmlNode contents = comment.Contents;
			contents.AppendChild(contents.OwnerDocument.CreateElement("p")).InnerText = text;
			comment.Contents = contents;
			return comment;
		}

		[Test]
		public void AssignVerses_PlacesEachActiveThreadOnAShownVerse()
		{
			ParatextCommentManager manager = ParatextCommentManager.Get(scrText);
			// Of these five threads only "exact" and "after" are active notes in chapter 1. The
			// resolved thread, the back-translation note and the note in chapter 2 are expected to
			// get no place.
			manager.AddComment(Note(scrText, "exact", "RUT 1:3"));
			manager.AddComment(Note(scrText, "after", "RUT 1:5", text: "later verse"));
			manager.AddComment(Note(scrText, "resolved", "RUT 1:2", NoteStatus.Resolved));
			manager.AddComment(Note(scrText, "bt", "RUT 1:1", type: NoteType.BackTranslation));
			manager.AddComment(Note(scrText, "other chapter", "RUT 2:1"));

			manager.AssignVerses(Refs("RUT 1:1", "RUT 1:2", "RUT 1:3", "RUT 1:4"));

			// Expected: 1:1 and 1:2 carry nothing, because their threads are a back translation
			// and a resolved note. 1:3 has "exact", and 1:4 takes "after" from the unshown 1:5.
			Assert.That(Refs("RUT 1:1", "RUT 1:2", "RUT 1:3", "RUT 1:4").Select(manager.HasCommentForVerse), Is.EqualTo(new[] { false, false, true, true }));
			// A thread on a verse not shown goes to the last shown verse before it.
			var annotation = (CommentAnnotation)manager.GetAnnotations(Ref("RUT 1:4")).Single();
			Assert.That(annotation.Thread.Id, Is.EqualTo("after"));
			Assert.That(annotation.HoverText, Is.EqualTo("later verse"));

			// With nothing shown before it, a thread goes to the first verse; it stays there while
			// that verse is shown, though a verse before its own is shown later.
			manager.AssignVerses(Refs("RUT 1:4", "RUT 1:5"));
			// Trace: the call before put "exact" (1:3) on 1:4, the first shown verse, and "after"
			// on 1:5 itself. Now 1:5 is gone, so "after" falls back to 1:4, while "exact" keeps
			// 1:4 rather than moving to 1:2.
			manager.AssignVerses(Refs("RUT 1:2", "RUT 1:4"));
			Assert.That(manager.HasCommentForVerse(Ref("RUT 1:2")), Is.False);
			Assert.That(manager.GetAnnotations(Ref("RUT 1:4")).Cast<CommentAnnotation>().Select(a => a.Thread.Id), Is.EquivalentTo(new[] { "exact", "after" }));

			// Clearing with null is expected to drop every placement made above.
			manager.ClearCacheFor(null);
			Assert.That(manager.HasCommentForVerse(Ref("RUT 1:4")), Is.False);
		}

		[Test]
		public void CommentAnnotationSource_ShowsTheThreadsAndPassesOnTheirChanges()
		{
			ParatextCommentManager manager = ParatextCommentManager.Get(scrText);
			manager.AddComment(Note(scrText, "t1", "RUT 1:2"));
			var changed = new List<ScrText>();
			// Records the project that each AnnotationsChanged event names. The handler is removed
			// in finally because the source is the shared Instance, which outlives the test.
			void OnChanged(object sender, AnnotationsChangedEventArgs e) => changed.Add(e.ScrText);
			CommentAnnotationSource.Instance.AnnotationsChanged += OnChanged;
			try
			{
				CommentAnnotationSource.Instance.AssignVerses(scrText, Refs("RUT 1:1", "RUT 1:2"), null);
				Annotation annotation = CommentAnnotationSource.Instance.GetAnnotations(scrText, Ref("RUT 1:2")).Single();
				Assert.That(annotation.Style, Is.EqualTo("commentTodo"));
				Assert.That(annotation.ScriptureSelection.VerseRef, Is.EqualTo(Ref("RUT 1:2")));

				// The assertion after the finally block expects exactly one event over the whole
				// block, naming this project, and saving is the step meant to raise it.
				manager.Save();
			}
			finally
			{
				CommentAnnotationSource.Instance.AnnotationsChanged -= OnChanged;
			}
			Assert.That(changed, Is.EqualTo(new[] { scrText }));
		}

		[Test]
		public void CreateMultiScrTextComment_CopiesTheNoteIntoEachProjectsOwnThread()
		{
			ScrText other = projects.Add("OTH", "en", "", TestProjects.Book("RUT", "uno"));
			scrText = ScrTextCollection.Get("TST");
			Comment comment = Note(scrText, "t1", "RUT 1:1", text: "Check this");

			ParatextCommentManager.CreateMultiScrTextComment(comment, new List<ScrText> { scrText, other }, true, scrText);

			foreach (ScrText project in new[] { scrText, other })
			{
				CommentThread thread = ParatextCommentManager.Get(project).FindThreads().Single();
				Assert.That(thread.Id, Is.Not.EqualTo("t1"));
				Comment copy = thread.Comments.Single();
				// Each copy gets a new thread id, and its text gains a prefix naming both projects
				// in list order, "TST, OTH".
				Assert.That(copy.Contents.InnerText, Is.EqualTo("[Projects: TST, OTH] Check this"));
				Assert.That(copy.VerseRefStr, Is.EqualTo("RUT 1:1"));
			}
			// The copy's Verse text comes from OTH's own RUT 1:1, "uno", and not from TST.
			Assert.That(ParatextCommentManager.Get(other).FindThreads().Single().Comments.Single().Verse, Does.Contain("uno"));
			Assert.That(comment.Contents.InnerText, Is.EqualTo("Check this"), "the given note is left as it was");
		}
	}
}
