/*
 * Tests the item change watcher, which watches items from its constructor until the using block
 * disposes it. When no watched item differs at the end, the undo/redo stack stays empty. When one
 * or more items changed, one entry labelled with the watcher's description is pushed, and undoing
 * or redoing it restores every item. TestItem supplies cloning and deep equality. The derived
 * watcher turns an original/new pair into an ItemChange that writes saved field values back onto
 * the live object.
 */
using System;
using System.Linq;
using NUnit.Framework;

// ReSharper disable InconsistentNaming
namespace PtxUtils.UndoRedo
{
	[TestFixture]
	public class ItemChangeWatcherTests
	{
		private UndoRedoStack stack;

		[SetUp]
		public void Setup()
		{
			stack = new UndoRedoStack();
		}

		[Test]
		public void ChangeWatcher_NoChanges()
		{
			var item1Original = new TestItem("Monkey", 5);
			var item2Original = new TestItem("Soup", 2);

			using (new TestItemChangeWatcher(stack, "Stuff", item1Original, item2Original))
			{
				// Assigning the value it already holds leaves the item deep-equal to its starting
				// state, so no entry is expected on the stack.
				item1Original.StrField = "Monkey";
			}

			UndoRedoStackTests.VerifyStackState(stack, false, false, "", "");
			VerifyItem(item1Original, "Monkey", 5);
			VerifyItem(item2Original, "Soup", 2);
		}

		[Test]
		public void ChangeWatcher_OneItemChanged()
		{
			var item1Original = new TestItem("Monkey", 5);
			var item2Original = new TestItem("Soup", 2);

			using (new TestItemChangeWatcher(stack, "Stuff", item1Original, item2Original))
			{
				item2Original.StrField = "Porridge";
				item2Original.IntField = 3;
			}

			UndoRedoStackTests.VerifyStackState(stack, true, false, "Stuff", "");
			VerifyItem(item1Original, "Monkey", 5);
			VerifyItem(item2Original, "Porridge", 3);

			stack.Undo();

			UndoRedoStackTests.VerifyStackState(stack, false, true, "", "Stuff");
			VerifyItem(item1Original, "Monkey", 5);
			VerifyItem(item2Original, "Soup", 2);

			stack.Redo();

			UndoRedoStackTests.VerifyStackState(stack, true, false, "Stuff", "");
			VerifyItem(item1Original, "Monkey", 5);
			VerifyItem(item2Original, "Porridge", 3);
		}

		[Test]
		public void ChangeWatcher_MultipleItemsChanged()
		{
			var item1Original = new TestItem("Monkey", 5);
			var item2Original = new TestItem("Soup", 2);

			using (new TestItemChangeWatcher(stack, "Stuff", item1Original, item2Original))
			{
				item1Original.StrField = "Chimp";
				item1Original.IntField = 4;
				item2Original.StrField = "Porridge";
				item2Original.IntField = 3;
			}

			UndoRedoStackTests.VerifyStackState(stack, true, false, "Stuff", "");
			VerifyItem(item1Original, "Chimp", 4);
			VerifyItem(item2Original, "Porridge", 3);

			// A single Undo reverts both items and leaves CanUndo false, so changes to several
			// items are grouped under one stack entry.
			stack.Undo();

			UndoRedoStackTests.VerifyStackState(stack, false, true, "", "Stuff");
			VerifyItem(item1Original, "Monkey", 5);
			VerifyItem(item2Original, "Soup", 2);

			stack.Redo();

			UndoRedoStackTests.VerifyStackState(stack, true, false, "Stuff", "");
			VerifyItem(item1Original, "Chimp", 4);
			VerifyItem(item2Original, "Porridge", 3);
		}

		private void VerifyItem(TestItem item, string expectedStrField,
			int expectedIntField)
		{
			Assert.AreEqual(expectedStrField, item.StrField);
			Assert.AreEqual(expectedIntField, item.IntField);
		}

		private sealed class TestItem : ICloneable, IDeepEquatable<TestItem>
		{
			public string Id { get; private set; }
			public string StrField;
			public int IntField;

			public TestItem(string strField, int intField)
			{
				// The Id is a new GUID per constructed item, giving it an identity separate from
				// its field values that equality checks and lookups can rely on.
				Id = Guid.NewGuid().ToString();
				StrField = strField;
				IntField = intField;
			}

			public object Clone()
			{
				// The initializer overwrites the clone's fresh GUID with the source Id, so a clone
				// deep-equals its source and can be matched back to it by Id.
				return new TestItem(StrField, IntField) { Id = Id };
			}

			public bool DeepEquals(TestItem other)
			{
				// Compares Id and both fields, so an item with the same values but a different Id
				// is not equal; other is dereferenced and must not be null.
				return other.Id == Id && other.IntField == IntField &&
					other.StrField == StrField;
			}
		}

		private sealed class TestItemChangeWatcher : ItemChangeWatcher<TestItem>
		{
			/// <summary>
			/// Holds the live instances passed in, so created changes target objects the caller
			/// still references.
			/// </summary>
			private TestItem[] itemsToWatch;

			public TestItemChangeWatcher(UndoRedoStack stack, string description,
				params TestItem[] itemsToWatch) : base(stack, description, itemsToWatch)
			{
				this.itemsToWatch = itemsToWatch;
			}

			protected override UndoRedoChange CreateChange(TestItem originalState, TestItem newState)
			{
				// Finds the watched instance with the same Id so Undo and Redo write to the live
				// object; if no Id matches, the change gets a null item.
				return new ItemChange(itemsToWatch.FirstOrDefault(item => item.Id == originalState.Id),
					originalState.StrField, newState.StrField, originalState.IntField, newState.IntField);
			}
		}

		/// <summary>
		/// Stores before and after values of both fields, so Undo and Redo simply overwrite them
		/// and give the same result however often they run. Its Description is empty, yet the tests
		/// expect the stack to report "Stuff", the watcher's description.
		/// </summary>
		private sealed class ItemChange : UndoRedoChange
		{
			private readonly TestItem item;
			private readonly string originalStr;
			private readonly string newStr;
			private readonly int originalInt;
			private readonly int newInt;

			public ItemChange(TestItem item, string originalStr, string newStr, int originalInt, int newInt)
			{
				this.item = item;
				this.originalStr = originalStr;
				this.newStr = newStr;
				this.originalInt = originalInt;
				this.newInt = newInt;
			}

			public void Undo()
			{
				item.StrField = originalStr;
				item.IntField = originalInt;
			}

			public void Redo()
			{
				item.StrField = newStr;
				item.IntField = newInt;
			}

			public string Description { get { return ""; } }
		}
	}
}
