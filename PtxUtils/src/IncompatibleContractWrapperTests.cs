/*
 * These tests exercise IncompatibleContractWrapper.WrapObject, which lets an object written
 * against the V1 test contracts be used through the V2 interface of the same name. Each test
 * builds a V1 object, either a hand-written mock below or a Rhino Mocks mock or stub, and wraps
 * it. It then reads, writes, calls or subscribes through the V2 view and checks the outcome on one
 * side or the other. Nested contract objects in properties, indexers, arguments, return values,
 * event arguments and enumerations cross the boundary too, as the StringProperty checks on them
 * show.
 */
using System.Collections.Generic;
using System.Linq;
using NUnit.Framework;
using PtxUtils.TestContractsV1;
using Rhino.Mocks;
using TestContractV2 = PtxUtils.TestContractsV2;

namespace PtxUtils
{
	[TestFixture]
	public class IncompatibleContractWrapperTests
	{
		[Test]
		public void Getters()
		{
			// The V1 value Enumeration.Value2 must read back as V2's Value2. The final array seeds
			// the mock's indexer list, so only the key "b4" resolves.
			TestContractV2.InterfaceA a = IncompatibleContractWrapper.WrapObject<TestContractV2.InterfaceA>(new MockInterfaceA("a1", 5, Enumeration.Value2, new[] { new MockInterfaceB { StringProperty = "b1" }, new MockInterfaceB { StringProperty = "b2" } }, new MockInterfaceB { StringProperty = "b3" }, new[] { "b4" }));
			Assert.That(a.StringProperty, Is.EqualTo("a1"));
			Assert.That(a.IntProperty, Is.EqualTo(5));
			Assert.That(a.EnumProperty, Is.EqualTo(TestContractV2.Enumeration.Value2));
			// Each V1 MockInterfaceB in the array is read here as a V2 InterfaceB. EquivalentTo
			// ignores the order of the items.
			Assert.That(a.EnumerableProperty.Select(s => s.StringProperty), Is.EquivalentTo(new[] { "b1", "b2" }));
			Assert.That(a.ContractObjectProperty.StringProperty, Is.EqualTo("b3"));
			// The mock's indexer builds a new MockInterfaceB named after the key, so "b4" yields
			// "b4". A key that is not in the list would give null.
			Assert.That(a["b4"].StringProperty, Is.EqualTo("b4"));
			// The V1 mock has none of the New* members, so these reads expect defaults: null for
			// references, 0 for the int and ValueA for the new enum.
			Assert.That(a.NewStringProperty, Is.Null);
			Assert.That(a.NewIntProperty, Is.EqualTo(0));
			Assert.That(a.NewEnumProperty, Is.EqualTo(TestContractV2.NewEnumeration.ValueA));
			Assert.That(a.NewEnumerableProperty, Is.Null);
			Assert.That(a.NewContractObjectProperty, Is.Null);
		}

		[Test]
		public void Setters()
		{
			var mockObj = new MockInterfaceA();
			// The wrapper sits over mockObj, so every assignment made through a is checked on
			// mockObj directly.
			TestContractV2.InterfaceA a = IncompatibleContractWrapper.WrapObject<TestContractV2.InterfaceA>(mockObj);
			a.StringProperty = "a1";
			Assert.That(mockObj.StringProperty, Is.EqualTo("a1"));
			a.IntProperty = 5;
			Assert.That(mockObj.IntProperty, Is.EqualTo(5));
			a.EnumProperty = TestContractV2.Enumeration.Value2;
			Assert.That(mockObj.EnumProperty, Is.EqualTo(Enumeration.Value2));
			// The assigned values are V2 wrappers. Reading them back from mockObj as V1 InterfaceB
			// shows that they reach the V1 object in V1 form.
			a.EnumerableProperty = new[] { IncompatibleContractWrapper.WrapObject<TestContractV2.InterfaceB>(new MockInterfaceB { StringProperty = "b1" }), IncompatibleContractWrapper.WrapObject<TestContractV2.InterfaceB>(new MockInterfaceB { StringProperty = "b2" }) };
			Assert.That(mockObj.EnumerableProperty.Select(s => s.StringProperty), Is.EquivalentTo(new[] { "b1", "b2" }));
			a.ContractObjectProperty = IncompatibleContractWrapper.WrapObject<TestContractV2.InterfaceB>(new MockInterfaceB { StringProperty = "b3" });
			Assert.That(mockObj.ContractObjectProperty.StringProperty, Is.EqualTo("b3"));
			// MockInterfaceA's indexer setter records only the key. The read that follows returns
			// a fresh object named "b4", not the assigned one, and the assertion holds either way.
			a["b4"] = IncompatibleContractWrapper.WrapObject<TestContractV2.InterfaceB>(new MockInterfaceB { StringProperty = "b4" });
			Assert.That(mockObj["b4"].StringProperty, Is.EqualTo("b4"));
			// No assertions follow for the V2-only members. The test only requires these
			// assignments to complete without throwing.
			a.NewStringProperty = "a1";
			a.NewIntProperty = 5;
			a.NewEnumProperty = TestContractV2.NewEnumeration.ValueB;
			a.NewEnumerableProperty = new[] { IncompatibleContractWrapper.WrapObject<TestContractV2.InterfaceB>(new MockInterfaceB { StringProperty = "b1" }), IncompatibleContractWrapper.WrapObject<TestContractV2.InterfaceB>(new MockInterfaceB { StringProperty = "b2" }) };
			a.NewContractObjectProperty = IncompatibleContractWrapper.WrapObject<TestContractV2.InterfaceB>(new MockInterfaceB { StringProperty = "b3" });
		}

		[Test]
		[Explicit("Not working on the build machine for some strange reason")]
		public void Methods()
		{
			// Old to new
			var mockObj = MockRepository.GenerateMock<InterfaceA>();
			var mockChild = new MockInterfaceB { StringProperty = "b1" };
			// Expect records each call with its arguments. VerifyAllExpectations then fails unless
			// the wrapper forwarded every one of them to the mock with matching arguments.
			mockObj.Expect(m => m.VoidNoParamsMethod());
			mockObj.Expect(m => m.StringNoParamsMethod()).Return("test");
			mockObj.Expect(m => m.PrimitiveNoParamsMethod()).Return(true);
			mockObj.Expect(m => m.ContractObjectNoParamsMethod()).Return(mockChild);
			// The expectation names mockChild, but the later call passes b, its wrapper.
			// MockInterfaceB does not override Equals, so the wrapper must hand over the same
			// mockChild instance for this expectation to match.
			mockObj.Expect(m => m.VoidParamsMethod("param1", mockChild));
			mockObj.Expect(m => m.ContractObjectParamsMethod(Enumeration.Value3, mockChild)).Return(mockChild);
			TestContractV2.InterfaceA a = IncompatibleContractWrapper.WrapObject<TestContractV2.InterfaceA>(mockObj);
			TestContractV2.InterfaceB b = IncompatibleContractWrapper.WrapObject<TestContractV2.InterfaceB>(mockChild);
			a.VoidNoParamsMethod();
			Assert.That(a.StringNoParamsMethod(), Is.EqualTo("test"));
			Assert.That(a.PrimitiveNoParamsMethod(), Is.True);
			Assert.That(a.ContractObjectNoParamsMethod().StringProperty, Is.EqualTo("b1"));
			a.VoidParamsMethod("param1", b);
			Assert.That(a.ContractObjectParamsMethod(TestContractV2.Enumeration.Value3, b).StringProperty, Is.EqualTo("b1"));
			mockObj.VerifyAllExpectations();

			// New to old
			var newMockObj = IncompatibleContractWrapper.WrapObject<TestContractV2.InterfaceA>(MockRepository.GenerateStub<InterfaceA>());
			// A stub of the V1 interface has none of these V2-only methods. The checks expect void
			// calls to do nothing and other calls to return null or false.
			newMockObj.NewVoidNoParamsMethod();
			Assert.That(newMockObj.NewStringNoParamsMethod(), Is.Null);
			Assert.That(newMockObj.NewPrimitiveNoParamsMethod(), Is.False);
			Assert.That(newMockObj.NewContractObjectNoParamsMethod(), Is.Null);
			newMockObj.NewVoidParamsMethod("param1", b);
			// ContractObjectParamsMethod does exist in V1. On an unconfigured stub it returns
			// null, and that null must come back through the wrapper as null.
			Assert.That(newMockObj.ContractObjectParamsMethod(TestContractV2.Enumeration.Value3, b), Is.Null);
		}

		[Test]
		[Explicit("Not working on the build machine for some strange reason")]
		public void Events()
		{
			// Old to New
			var mockChild = new MockInterfaceB();
			var mockEventArgsOldChild = MockRepository.GenerateStub<InterfaceA>();
			mockEventArgsOldChild.StringProperty = "a1";
			var mockEventArgs = MockRepository.GenerateStub<EventArgsInterface>();
			// The V1 arguments return a V1 InterfaceA, while the V2 handler reads
			// e.ContractObjectProperty as a V2 InterfaceA. The arguments must therefore be
			// converted before they reach the handler.
			mockEventArgs.Stub(o => o.ContractObjectProperty).Return(mockEventArgsOldChild);
			TestContractV2.InterfaceB newChild = IncompatibleContractWrapper.WrapObject<TestContractV2.InterfaceB>(mockChild);
			TestContractV2.InterfaceA eventResult = null;
			TestContractV2.EventHandler eventHandler = (sender, e) => { eventResult = e.ContractObjectProperty; };
			newChild.Event += eventHandler;
			mockChild.RaiseEvent(mockEventArgs);
			Assert.That(eventResult.StringProperty, Is.EqualTo("a1"));
			eventResult = null;
			// Removing the same delegate instance must detach the underlying V1 subscription, so
			// raising the event again leaves eventResult null.
			newChild.Event -= eventHandler;
			mockChild.RaiseEvent(mockEventArgs);
			Assert.That(eventResult, Is.Null);

			// New to Old
			newChild.NewEvent += eventHandler;
		}

		[Test]
		public void EnumerableObject()
		{
			var mockChild1 = new MockInterfaceB { StringProperty = "b1" };
			var mockChild2 = new MockInterfaceB { StringProperty = "b2" };
			var mockObj = new MockInterfaceC(mockChild1, mockChild2);
			// Select enumerates the V2 InterfaceC, so enumerating the wrapped MockInterfaceC must
			// yield V2 InterfaceB items.
			TestContractV2.InterfaceC newObj = IncompatibleContractWrapper.WrapObject<TestContractV2.InterfaceC>(mockObj);
			Assert.That(newObj.Select(b => b.StringProperty), Is.EquivalentTo(new[] { "b1", "b2" }));
		}

		#region Mock child class

		private class MockInterfaceA : InterfaceA
		{
			/// <summary>
			/// This list holds indexer keys only, not assigned objects. Repeated setter calls add
			/// duplicate keys, which is harmless because the getter only tests membership.
			/// </summary>
			private readonly List<string> _list = new List<string>();

			public MockInterfaceA()
			{
			}

			public MockInterfaceA(string s, int i, Enumeration e, IEnumerable<InterfaceB> ep, InterfaceB cop,
			                         string[] list)
			{
				StringProperty = s;
				IntProperty = i;
				EnumProperty = e;
				EnumerableProperty = ep;
				ContractObjectProperty = cop;
				_list.AddRange(list);
			}

			public void VoidNoParamsMethod()
			{
				throw new System.NotImplementedException();
			}

			public string StringNoParamsMethod()
			{
				throw new System.NotImplementedException();
			}

			public bool PrimitiveNoParamsMethod()
			{
				throw new System.NotImplementedException();
			}

			public InterfaceB ContractObjectNoParamsMethod()
			{
				throw new System.NotImplementedException();
			}

			public void VoidParamsMethod(string param1, InterfaceB param2)
			{
				throw new System.NotImplementedException();
			}

			public InterfaceB ContractObjectParamsMethod(Enumeration param1, InterfaceB param2)
			{
				throw new System.NotImplementedException();
			}

			public string StringProperty { get; set; }

			public int IntProperty { get; set; }

			public Enumeration EnumProperty { get; set; }

			public IEnumerable<InterfaceB> EnumerableProperty { get; set; }

			public InterfaceB ContractObjectProperty { get; set; }

			public InterfaceB this[string id]
			{
				get
				{
					if (_list.Contains(id))
						return new MockInterfaceB { StringProperty = id };

					return null;
				}
				set { _list.Add(id); }
			}
		}

		private class MockInterfaceB : InterfaceB
		{
			public event EventHandler Event;
			/// <summary>
			/// RaiseEvent lets the Events test fire the V1 event from outside the class. The null
			/// check skips the call when no handler is attached, which is the state after the test
			/// unsubscribes.
			/// </summary>
			public void RaiseEvent(EventArgsInterface e)
			{
				if (Event != null)
					Event(this, e);
			}

			public string StringProperty { get; set; }
		}

		private class MockInterfaceC : InterfaceC
		{
			private readonly List<InterfaceB> items;

			public MockInterfaceC(params InterfaceB[] items)
			{
				// The params array is copied into a list. Length and the int indexer both read
				// that list, so an index outside 0..Count-1 throws ArgumentOutOfRangeException.
				this.items = items.ToList();
			}

			public IEnumerator<InterfaceB> GetEnumerator()
			{
				return items.GetEnumerator();
			}

			/// <summary>
			/// The non-generic enumerator forwards to the generic one, so both enumerate the same
			/// list.
			/// </summary>
			System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
			{
				return GetEnumerator();
			}

			public int Length
			{
				get { return items.Count; }
			}

			/// <summary>
			/// Gets the Item for the specified index.
			/// </summary>
			public InterfaceB this[int index]
			{
				get { return items[index]; }
			}
		}

		#endregion
	}
}
