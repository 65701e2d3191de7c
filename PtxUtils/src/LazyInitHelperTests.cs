/*
 * Tests LazyInitHelper<T>, which runs its factory on the first cast to T and keeps returning that
 * instance until Reset disposes and clears it or Set replaces it. Each test reads InternalValue to
 * see the held object without creating one, so a check before a cast shows whether the factory has
 * run yet.
 */
using NUnit.Framework;
using System;

namespace PtxUtils
{
	[TestFixture]
	public class LazyInitHelperTests
	{
		/// <summary>
		/// Records disposal in IsDisposed so tests can see that Reset disposes the object it drops.
		/// </summary>
		private sealed class TestObj : IDisposable
		{
			public bool IsDisposed;

			#region IDisposable
			public void Dispose()
			{
				IsDisposed = true;
			}
			#endregion IDisposable
		}

		#region Test Methods

		[Test]
		public void InitCalled()
		{
			var helper = new LazyInitHelper<TestObj>(() => new TestObj());

			// Test internal methods first
			Assert.That(helper.InternalValue, Is.Null);
			// The cast is what runs the factory: InternalValue is null just before it and filled
			// just after.
			Assert.That((TestObj)helper, Is.Not.Null);
			Assert.That(helper.InternalValue, Is.Not.Null);
		}

		[Test]
		public void SameObjectReferenceReturned()
		{
			var helper = new LazyInitHelper<TestObj>(() => new TestObj());

			// Test internal methods first
			Assert.That(helper.InternalValue, Is.Null);
			var obj1 = (TestObj)helper;
			Assert.That(obj1, Is.Not.Null);
			Assert.That(helper.InternalValue, Is.SameAs(obj1));
			var obj2 = (TestObj)helper;
			Assert.That(obj2, Is.SameAs(obj1));
			Assert.That(helper.InternalValue, Is.SameAs(obj2));
		}

		[Test]
		public void ResetCausesCreateNewObj()
		{
			var helper = new LazyInitHelper<TestObj>(() => new TestObj());

			// Test internal methods first
			Assert.That(helper.InternalValue, Is.Null);
			var obj1 = (TestObj)helper;
			Assert.That(obj1, Is.Not.Null);
			Assert.That(obj1.IsDisposed, Is.False);
			Assert.That(helper.InternalValue, Is.SameAs(obj1));

			// Reset disposes obj1 and clears the slot, so the next cast builds a fresh instance
			// instead of returning the disposed one.
			helper.Reset();
			Assert.That(helper.InternalValue, Is.Null);
			Assert.That(obj1.IsDisposed, Is.True);
			var obj2 = (TestObj)helper;
			Assert.That(obj2, Is.Not.SameAs(obj1));
			Assert.That(obj2.IsDisposed, Is.False);
			Assert.That(helper.InternalValue, Is.SameAs(obj2));
		}

		[Test]
		public void SetSetsObj()
		{
			var helper = new LazyInitHelper<TestObj>(() => new TestObj());

			// Test internal methods first
			Assert.That(helper.InternalValue, Is.Null);
			var obj1 = new TestObj();
			helper.Set(obj1);
			Assert.That(helper.InternalValue, Is.SameAs(obj1));
		}

		[Test]
		public void ResetSetObj()
		{
			var helper = new LazyInitHelper<TestObj>(() => new TestObj());

			// Test internal methods first
			Assert.That(helper.InternalValue, Is.Null);
			var obj1 = new TestObj();
			helper.Set(obj1);
			Assert.That(helper.InternalValue, Is.SameAs(obj1));

			// A value stored by Set is dropped by Reset just like a factory-made one, and the
			// factory supplies the next value.
			helper.Reset();
			Assert.That(helper.InternalValue, Is.Null);
			var obj2 = (TestObj)helper;
			Assert.That(obj2, Is.Not.SameAs(obj1));
			Assert.That(helper.InternalValue, Is.SameAs(obj2));
		}
		#endregion Test Methods
	}
}
