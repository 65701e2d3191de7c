/*
 * Tests UndoRedoStack with a change type that only counts how often Undo and Redo are called. Each
 * test adds changes, then undoes, redoes or clears them. It checks CanUndo and CanRedo, the
 * descriptions of the next entries to undo and redo, each change's call counts, and how often
 * Modified fired. Modified is expected to fire once per successful call and never on a rejected
 * one. VerifyStackState is public and static so ItemChangeWatcherTests reuses it.
 */
using System;
using NUnit.Framework;

namespace PtxUtils.UndoRedo
{
	[TestFixture]
	public class UndoRedoStackTests
	{
		private UndoRedoStack stack;

		[SetUp]
		public void Setup()
		{
			stack = new UndoRedoStack();
		}

		[Test]
		public void AddChange()
		{
			int modifiedCount = 0;
			// Counts Modified events; each assert checks the count rose by exactly one per
			// successful stack call.
			stack.Modified += () => ++modifiedCount;
			VerifyStackState(stack, false, false, "", "");

			var change1 = new TestUndoRedoChange("The first change");
			stack.AddChange(change1);
			Assert.AreEqual(1, modifiedCount);
			VerifyStackState(stack, true, false, "The first change", "");
			// Adding does not call Redo or Undo on the change, so both counts stay zero.
			VerifyChange(change1, 0, 0);

			var change2 = new TestUndoRedoChange("The second change");
			stack.AddChange(change2);
			Assert.AreEqual(2, modifiedCount);
			VerifyStackState(stack, true, false, "The second change", "");
			VerifyChange(change2, 0, 0);

			// A null change is rejected with ArgumentNullException, and the count staying at 2
			// shows Modified was not raised.
			Assert.Throws(typeof(ArgumentNullException), () => stack.AddChange(null));
			Assert.AreEqual(2, modifiedCount);

			// Test not being able to perform a change that's already on the stack
			stack.Undo();
			VerifyStackState(stack, true, true, "The first change", "The second change");
			Assert.AreEqual(3, modifiedCount);
			// After one Undo, change1 sits on the undo side and change2 on the redo side;
			// re-adding either is rejected without raising Modified.
			Assert.Throws(typeof(ArgumentException), () => stack.AddChange(change1));
			Assert.AreEqual(3, modifiedCount);
			Assert.Throws(typeof(ArgumentException), () => stack.AddChange(change2));
			Assert.AreEqual(3, modifiedCount);

			// After successfully changing, the redo stack should be cleared
			var change3 = new TestUndoRedoChange("The third change");
			stack.AddChange(change3);
			// Four events: three successful adds plus the Undo, since the two rejected adds raised
			// nothing.
			Assert.AreEqual(4, modifiedCount);
			VerifyStackState(stack, true, false, "The third change", "");
		}

		[Test]
		public void Undo()
		{
			int modifiedCount = 0;
			stack.Modified += () => ++modifiedCount;

			VerifyStackState(stack, false, false, "", "");
			Assert.AreEqual(0, modifiedCount);

			var change1 = new TestUndoRedoChange("The first change");
			var change2 = new TestUndoRedoChange("The second change");
			var change3 = new TestUndoRedoChange("The third change");

			stack.AddChange(change1);
			stack.AddChange(change2);
			stack.AddChange(change3);
			Assert.AreEqual(3, modifiedCount);

			VerifyStackState(stack, true, false, "The third change", "");
			VerifyChange(change1, 0, 0);
			VerifyChange(change2, 0, 0);
			VerifyChange(change3, 0, 0);

			stack.Undo();
			Assert.AreEqual(4, modifiedCount);

			VerifyStackState(stack, true, true, "The second change", "The third change");
			VerifyChange(change1, 0, 0);
			VerifyChange(change2, 0, 0);
			// Undo starts from the most recent entry, so change3 is reverted first and the undo
			// description moves down to change2.
			VerifyChange(change3, 1, 0);

			stack.Undo();
			Assert.AreEqual(5, modifiedCount);

			VerifyStackState(stack, true, true, "The first change", "The second change");
			VerifyChange(change1, 0, 0);
			VerifyChange(change2, 1, 0);
			VerifyChange(change3, 1, 0);

			stack.Undo();
			Assert.AreEqual(6, modifiedCount);

			// With every change undone, the redo description names the first change, since redoing
			// replays from the oldest entry.
			VerifyStackState(stack, false, true, "", "The first change");
			VerifyChange(change1, 1, 0);
			VerifyChange(change2, 1, 0);
			VerifyChange(change3, 1, 0);

			Assert.AreEqual(6, modifiedCount);
		}

		[Test]
		public void Redo()
		{
			int modifiedCount = 0;
			stack.Modified += () => ++modifiedCount;

			VerifyStackState(stack, false, false, "", "");
			Assert.AreEqual(0, modifiedCount);

			var change1 = new TestUndoRedoChange("The first change");
			var change2 = new TestUndoRedoChange("The second change");
			var change3 = new TestUndoRedoChange("The third change");

			stack.AddChange(change1);
			stack.AddChange(change2);
			stack.AddChange(change3);
			Assert.AreEqual(3, modifiedCount);

			// Undoes until the stack reports nothing left: three Undo calls, taking the Modified
			// count from 3 to 6.
			while (stack.CanUndo)
				stack.Undo();
			Assert.AreEqual(6, modifiedCount);

			VerifyStackState(stack, false, true, "", "The first change");
			VerifyChange(change1, 1, 0);
			VerifyChange(change2, 1, 0);
			VerifyChange(change3, 1, 0);

			stack.Redo();
			Assert.AreEqual(7, modifiedCount);

			VerifyStackState(stack, true, true, "The first change", "The second change");
			// Redo re-applies the oldest undone change first, so only change1 has a redo count of
			// 1.
			VerifyChange(change1, 1, 1);
			VerifyChange(change2, 1, 0);
			VerifyChange(change3, 1, 0);

			stack.Redo();
			Assert.AreEqual(8, modifiedCount);

			VerifyStackState(stack, true, true, "The second change", "The third change");
			VerifyChange(change1, 1, 1);
			VerifyChange(change2, 1, 1);
			VerifyChange(change3, 1, 0);

			stack.Redo();
			Assert.AreEqual(9, modifiedCount);

			// After three Redo calls, the redo side is empty and all changes are back on the undo
			// side in their original order.
			VerifyStackState(stack, true, false, "The third change", "");
			VerifyChange(change1, 1, 1);
			VerifyChange(change2, 1, 1);
			VerifyChange(change3, 1, 1);

			Assert.AreEqual(9, modifiedCount);
		}

		[Test]
		public void Clear()
		{
			int modifiedCount = 0;
			stack.Modified += () => ++modifiedCount;

			VerifyStackState(stack, false, false, "", "");

			var change1 = new TestUndoRedoChange("The first change");
			var change2 = new TestUndoRedoChange("The second change");
			var change3 = new TestUndoRedoChange("The third change");

			stack.AddChange(change1);
			stack.AddChange(change2);
			stack.AddChange(change3);
			Assert.AreEqual(3, modifiedCount);

			VerifyStackState(stack, true, false, "The third change", "");
			VerifyChange(change1, 0, 0);
			VerifyChange(change2, 0, 0);
			VerifyChange(change3, 0, 0);

			stack.Undo();
			stack.Undo();
			Assert.AreEqual(5, modifiedCount);

			VerifyStackState(stack, true, true, "The first change", "The second change");
			VerifyChange(change1, 0, 0);
			VerifyChange(change2, 1, 0);
			VerifyChange(change3, 1, 0);

			// Clear raises Modified once (5 to 6) and empties both sides, including the change
			// still waiting to be redone.
			stack.Clear();
			Assert.AreEqual(6, modifiedCount);

			VerifyStackState(stack, false, false, "", "");

			Assert.AreEqual(6, modifiedCount);
		}

		/// <summary>
		/// Expects empty strings, not null, for the descriptions when there is nothing to undo or
		/// redo.
		/// </summary>
		public static void VerifyStackState(UndoRedoStack stack, bool expectedCanUndo, bool expectedCanRedo,
			string expectedUndoDescription, string expectedRedoDescription)
		{
			Assert.AreEqual(expectedCanUndo, stack.CanUndo, "Wrong CanUndo state");
			Assert.AreEqual(expectedCanRedo, stack.CanRedo, "Wrong CanRedo state");
			Assert.AreEqual(expectedUndoDescription, stack.UndoDescription, "Wrong undo description");
			Assert.AreEqual(expectedRedoDescription, stack.RedoDescription, "Wrong redo description");
		}

		/// <summary>
		/// Compares how many times the stack invoked the change's Undo and Redo against the
		/// expected counts.
		/// </summary>
		private static void VerifyChange(TestUndoRedoChange change, int expectedUndoCount, int expectedRedoCount)
		{
			Assert.AreEqual(expectedUndoCount, change.UndoCount, "Wrong undo count");
			Assert.AreEqual(expectedRedoCount, change.RedoCount, "Wrong redo count");
		}

		/// <summary>
		/// Records calls instead of changing any data, so tests can see exactly which change the
		/// stack undid or redid.
		/// </summary>
		private class TestUndoRedoChange : UndoRedoChange
		{
			public int UndoCount;
			public int RedoCount;

			public TestUndoRedoChange(String description)
			{
				// The setter is private, so the description is fixed at construction.
				Description = description;
			}

			public void Undo()
			{
				UndoCount++;
			}

			public void Redo()
			{
				RedoCount++;
			}

			public string Description { get; private set; }
		}
	}
}
