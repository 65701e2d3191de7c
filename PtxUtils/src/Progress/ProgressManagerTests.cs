using System;
using System.Collections.Generic;
using NUnit.Framework;

namespace PtxUtils.Progress
{
    /// <summary>
    /// The expected AbsValue figures assume each StartTask maps its range onto the slice of the
    /// parent that its current step covers, so 0 to 10 at top level makes each unit 0.1 of the
    /// whole.
    /// </summary>
    [TestFixture]
    public class ProgressManagerTests
    {
        /// <summary>
        /// Reset the mgr before each test.
        /// </summary>
        [SetUp]
        public void Setup()
        {
            // Progress.Mgr is shared static state, so every test starts from an empty task stack;
            // without the reset a session left open by a failed test would nest the next test's
            // tasks and shift every AbsValue.
            Progress.Mgr.Reset();
        }

        #region Incrementing Tests

        /// <summary>
        /// Test incrementing the value.
        /// </summary>
        [Test]
        public void Progress_Increment()
        {

            using (IProgressSession progress = Progress.Mgr.StartTask(0, 10, c_Text1))
            {
                // No progress should have been made yet
                Assert.AreEqual(0, Progress.Mgr.AbsValue, c_Delta);

                // Setting Value directly places the session at an absolute position rather than
                // adding to it, so each following Incr starts from a known value.
                progress.Value = 0;

                // Increment just once
                progress.Incr(1);
                Assert.AreEqual(1, progress.Value);
                // With a 0 to 10 range and no parent, AbsValue is value divided by 10: 1 gives
                // 0.1.
                Assert.AreEqual(0.1, Progress.Mgr.AbsValue, c_Delta);

                progress.Value = 0;

                // Now increment more than once (4 steps of 10)
                progress.Incr(4);
                Assert.AreEqual(4, progress.Value);
                Assert.AreEqual(0.4, Progress.Mgr.AbsValue, c_Delta);
            }
        }

        /// <summary>
        /// Test incrementing the value more than once.
        /// </summary>
        [Test]
        public void Progress_IncrementMoreThenOnce()
        {
            // The range 0 to 20 halves each unit: 2 gives 0.1, 5 gives 0.25, 15 gives 0.75.
            using (IProgressSession progress =
                Progress.Mgr.StartTask(0, c_MaxValue * 2, c_Text1))
            {
                // No progress should have been made yet
                Assert.AreEqual(0, Progress.Mgr.AbsValue, c_Delta);

                // Increment just once
                progress.Incr(2);
                Assert.AreEqual(2, progress.Value);
                Assert.AreEqual(0.1, Progress.Mgr.AbsValue, c_Delta);

                progress.Incr(3);
                Assert.AreEqual(5, progress.Value);
                Assert.AreEqual(0.25, Progress.Mgr.AbsValue, c_Delta);

                progress.Incr(10);
                Assert.AreEqual(15, progress.Value);
                Assert.AreEqual(0.75, Progress.Mgr.AbsValue, c_Delta);

                // The last Incr(10) would reach 25 but Value stops at the maximum of 20, so
                // increments are clamped and AbsValue never passes 1.0.
                progress.Incr(10);
                Assert.AreEqual(c_MaxValue * 2, progress.Value);
                Assert.AreEqual(1.000, Progress.Mgr.AbsValue, c_Delta);
            }
        }

        /// <summary>
        /// Increment after the progress object has been disposed.
        /// </summary>
        [Test]
        public void Progress_Increment_AfterDispose()
        {
            // Disposing outside a using block shows that later reads and Incr calls throw
            // ObjectDisposedException rather than acting on a closed session.
            IProgressSession progress = Progress.Mgr.StartTask(0, 5, "bla");
            progress.Dispose();

            Assert.Throws<ObjectDisposedException>(() => { var x = progress.Value; });
            Assert.Throws<ObjectDisposedException>(() => { var x = progress.Text; });
            Assert.Throws<ObjectDisposedException>(() => progress.Incr(1));
        }
        #endregion

        #region Decrementing Tests

        /// <summary>
        /// Test decrementing the value.
        /// </summary>
        [Test]
        public void Progress_Decrement()
        {

            using (IProgressSession progress = Progress.Mgr.StartTask(0, c_MaxValue * 2, c_Text1))
            {

                // No progress should have been made yet
                Assert.AreEqual(0, Progress.Mgr.AbsValue, c_Delta);

                progress.Value = 8;

                // Decrement just once
                progress.Incr(-1);
                Assert.AreEqual(7, progress.Value);
                // On 0 to 20, a value of 7 gives 7 / 20 = 0.35; negative Incr moves the value down
                // with the same scale.
                Assert.AreEqual(0.35, Progress.Mgr.AbsValue, c_Delta);

                progress.Value = 8;

                // Now decrement more than once
                progress.Incr(-5);
                Assert.AreEqual(3, progress.Value);
                Assert.AreEqual(0.15, Progress.Mgr.AbsValue, c_Delta);
            }
        }

        /// <summary>
        /// Test decrementing the value more than once.
        /// </summary>
        [Test]
        public void Progress_DecrementMoreThenOnce()
        {
            using (IProgressSession progress = Progress.Mgr.StartTask(0, 10, c_Text1))
            {

                // No progress should have been made yet
                Assert.AreEqual(0, Progress.Mgr.AbsValue, c_Delta);

                progress.Value = 8;

                // Decrement just once
                progress.Incr(-1);
                Assert.AreEqual(7, progress.Value);
                Assert.AreEqual(0.7, Progress.Mgr.AbsValue, c_Delta);

                progress.Incr(-3);
                Assert.AreEqual(4, progress.Value);
                Assert.AreEqual(0.4, Progress.Mgr.AbsValue, c_Delta);

                // From 4, Incr(-5) would give -1, but Value stops at the minimum of 0, so
                // decrements are clamped as increments are.
                progress.Incr(-5);
                Assert.AreEqual(0, progress.Value);
                Assert.AreEqual(0.0, Progress.Mgr.AbsValue, c_Delta);



            }
        }

        #endregion

        #region Other Tests

        /// <summary>
        /// Test the AllowAbort property.
        /// </summary>
        [Test]
        public void Progress_AllowAbort()
        {
            // An indefinite task is opened first so that there is an outer session whose
            // AllowAbort the nested tasks can inherit.
            using (IIndefiniteProgressSession pgrIInitial = Progress.Mgr.StartIndefiniteTask())
            {
                pgrIInitial.AllowAbort = true;
                Assert.IsTrue(pgrIInitial.AllowAbort);

                using (IProgressSession pgrISecond = Progress.Mgr.StartTask(0, 10, c_Text1))
                {
                    // A new task takes AllowAbort from the session it is nested in rather than a
                    // fixed default.
                    Assert.IsTrue(pgrISecond.AllowAbort);
                    pgrISecond.AllowAbort = false;
                    Assert.IsFalse(pgrISecond.AllowAbort);
                }

                // The Progress Manager is making available the existing session in order to abort
                Assert.IsTrue(pgrIInitial.AllowAbort);
            }
        }

        /// <summary>
        /// Test the Text property.
        /// </summary>
        [Test]
        public void Progress_Text()
        {
            // The Text of each session is kept by that session, so closing a nested task must
            // leave the outer text untouched.
            using (IIndefiniteProgressSession pgrIInitial = Progress.Mgr.StartIndefiniteTask("Original text"))
            {
                Assert.AreEqual("Original text", pgrIInitial.Text);

                using (IProgressSession pgrISecond = Progress.Mgr.StartTask(0, 10, "Begin text"))
                {
                    Assert.AreEqual("Begin text", pgrISecond.Text);
                }

                // Shouldnt take on the begin text
                Assert.AreEqual("Original text", pgrIInitial.Text);
            }
        }

        #endregion

        #region Nesting Tests

        /// <summary>
        /// Test progress with no nested progress objects
        /// </summary>
        [Test]
        public void Progress_NoNesting()
        {
            // Start progress at bank=5 so as to test an offset from zero as a start position
            using (IProgressSession progress = Progress.Mgr.StartTask(5, 25, c_Text1))
            {
                // The start value is the range minimum, so AbsValue counts from there: 6 on 5 to
                // 25 gives (6 - 5) / 20 = 0.05.
                Assert.AreEqual(5, progress.Value);
                Assert.AreEqual(0, Progress.Mgr.AbsValue, c_Delta);

                // Increment just once
                progress.Incr(1);
                Assert.AreEqual(6, progress.Value);
                Assert.AreEqual(0.05, Progress.Mgr.AbsValue, c_Delta);

                // Now increment more than once
                progress.Incr(4);
                Assert.AreEqual(10, progress.Value);
                Assert.AreEqual(0.25, Progress.Mgr.AbsValue, c_Delta);

                // Decrement
                progress.Incr(-2);
                Assert.AreEqual(8, progress.Value);
                Assert.AreEqual(0.15, Progress.Mgr.AbsValue, c_Delta);

                // Decrement
                progress.Incr(-5);
                Assert.AreEqual(5, progress.Value);
                // Going back to the minimum 5 brings AbsValue back to 0 rather than below it.
                Assert.AreEqual(0, Progress.Mgr.AbsValue, c_Delta);
            }
        }

        /// <summary>
        /// Test incrementing a value with nested progress objects.
        /// </summary>
        [Test]
        public void Progress_Nesting_Increment()
        {
            // Instantiate the outer progress object
            using (IProgressSession pgrOuter = Progress.Mgr.StartTask(0, c_MaxValue * 2, "outer"))
            {
                Assert.AreEqual(0, pgrOuter.Value);
                Assert.AreEqual(0, Progress.Mgr.AbsValue, c_Delta);

                pgrOuter.Incr(1);
                Assert.AreEqual(1, pgrOuter.Value);
                Assert.AreEqual(0.05, Progress.Mgr.AbsValue, c_Delta);

                // Inner progress object encapsulates 10 items within the outer object
                using (IProgressSession pgrInner = Progress.Mgr.StartTask(2, 12, "inner"))
                {
                    Assert.AreEqual(2, pgrInner.Value);
                    Assert.AreEqual(0.05, Progress.Mgr.AbsValue, c_Delta);

                    pgrInner.Incr(5);
                    Assert.AreEqual(7, pgrInner.Value);
                    Assert.AreEqual(0.075, Progress.Mgr.AbsValue, c_Delta);

                    // This task maps onto the inner step from 7 to 8, which is 0.005 wide: 9 on 5
                    // to 10 gives 0.075 + 0.8 * 0.005 = 0.079.
                    using (IProgressSession pgrSub = Progress.Mgr.StartTask(5, 10, "inner inner"))
                    {
                        Assert.AreEqual(5, pgrSub.Value);
                        Assert.AreEqual(0.075, Progress.Mgr.AbsValue, c_Delta);

                        pgrSub.Incr(4);
                        Assert.AreEqual(9, pgrSub.Value);
                        Assert.AreEqual(0.079, Progress.Mgr.AbsValue, c_Delta);

                        // 9 + 3 would exceed 10, so the value is clamped to 10 and AbsValue
                        // reaches the end of the inner step, 0.08.
                        pgrSub.Incr(3);
                        Assert.AreEqual(10, pgrSub.Value);
                        Assert.AreEqual(0.08, Progress.Mgr.AbsValue, c_Delta);
                    }

                    // The Progres Mgr should have closed the inner inner session
                    Assert.AreEqual(7, pgrInner.Value);
                    // Closing the nested task returns AbsValue to what the parent alone gives; the
                    // child's progress is not kept in the parent.
                    Assert.AreEqual(0.075, Progress.Mgr.AbsValue, c_Delta);

                    pgrInner.Incr(10);
                    Assert.AreEqual(12, pgrInner.Value);
                    Assert.AreEqual(0.1, Progress.Mgr.AbsValue, c_Delta);
                }

                // Closing the inner task does not advance the outer value; the caller must Incr
                // the outer task to count the finished step.
                Assert.AreEqual(1, pgrOuter.Value);
                Assert.AreEqual(0.05, Progress.Mgr.AbsValue, c_Delta);
                pgrOuter.Incr(1);
                Assert.AreEqual(2, pgrOuter.Value);
                Assert.AreEqual(0.1, Progress.Mgr.AbsValue, c_Delta);
            }
        }


        /// <summary>
        /// Test nesting the AllowAbort property with outer Begin Call set to false.
        /// </summary>
        [Test]
        public void Progress_Nesting_AllowAbort_OuterBeginFalse()
        {
            using (IIndefiniteProgressSession pgrIInitial = Progress.Mgr.StartIndefiniteTask())
            {
                pgrIInitial.AllowAbort = true;

                using (IProgressSession pgrOuter = Progress.Mgr.StartTask(0, 10, "outer"))
                {
                    Assert.IsTrue(pgrOuter.AllowAbort);
                    pgrOuter.AllowAbort = false;
                    Assert.IsFalse(pgrOuter.AllowAbort);

                    using (IProgressSession pgrInner = Progress.Mgr.StartTask(5, 10, "inner"))
                    {
                        // Once a parent forbids abort, children start with it forbidden too.
                        Assert.IsFalse(pgrInner.AllowAbort);
                        // Setting true has no effect while an outer session forbids abort, so a
                        // child cannot allow what its parent denies.
                        pgrInner.AllowAbort = true;
                        Assert.IsFalse(pgrInner.AllowAbort);
                    }

                    // should take on it prior state
                    Assert.IsFalse(pgrOuter.AllowAbort);
                }

                // The Progress Manager is making available the existing session in order to abort
                Assert.IsTrue(pgrIInitial.AllowAbort);
            }
        }

        /// <summary>
        /// Test nesting the AllowAbort property with outer Begin Call set to true.
        /// </summary>
        [Test]
        public void Progress_Nesting_AllowAbort_OuterBeginTrue()
        {
            using (IIndefiniteProgressSession pgrIInitial = Progress.Mgr.StartIndefiniteTask())
            {
                pgrIInitial.AllowAbort = true;

                using (IProgressSession pgrOuter = Progress.Mgr.StartTask(0, 10, "outer"))
                {
                    Assert.IsTrue(pgrOuter.AllowAbort);

                    // Turning abort off in a child must not change the parent, whose value is seen
                    // again once the child is closed.
                    using (IProgressSession pgrInner = Progress.Mgr.StartTask(5, 10, "inner"))
                    {
                        Assert.IsTrue(pgrInner.AllowAbort);
                        pgrInner.AllowAbort = false;
                        Assert.IsFalse(pgrInner.AllowAbort);
                    }

                    // should take on it prior state
                    Assert.IsTrue(pgrOuter.AllowAbort);
                }

                // The Progress Manager is making available the existing session in order to abort
                Assert.IsTrue(pgrIInitial.AllowAbort);
            }
        }

        /// <summary>
        /// Test nesting the Text property.
        /// </summary>
        [Test]
        public void Progress_Nesting_Text()
        {
            using (IIndefiniteProgressSession pgrIInitial = Progress.Mgr.StartIndefiniteTask("Original text"))
            {
                Assert.AreEqual("Original text", pgrIInitial.Text);

                using (IProgressSession pgrOuter = Progress.Mgr.StartTask(0, 10, "Outer text"))
                {
                    Assert.AreEqual("Outer text", pgrOuter.Text);

                    using (IProgressSession pgrInner = Progress.Mgr.StartTask(2, 12, "Inner text"))
                    {
                        Assert.AreEqual("Inner text", pgrInner.Text);

                        // Two nested tasks can share the same range; each still keeps its own
                        // Text.
                        using (IProgressSession pgrInnerInner = Progress.Mgr.StartTask(2, 12, "Inner inner text"))
                        {
                            Assert.AreEqual("Inner inner text", pgrInnerInner.Text);
                        }

                        Assert.AreEqual("Inner text", pgrInner.Text);
                    }

                    Assert.AreEqual("Outer text", pgrOuter.Text);
                }

                // Text should go back to what it was at orginal Task
                Assert.AreEqual("Original text", pgrIInitial.Text);
            }
        }

        #endregion

        #region ForEach Tests

        /// <summary>
        /// Test ForEach with no progress information and Action which should run 
        /// on every item in list.
        /// </summary>
        [Test]
        public void ForEach_ActionisRunOnEachItemInList()
        {
            int totalCount = 0;
            var list = new List<int> { 1, 2, 3, 4, 5, 6 };
            
            // This overload takes an Action, so the loop cannot stop early and every item is
            // visited: 1 + ... + 6 = 21.
            PtxUtils.Progress.Progress.Mgr.ForEach(list, 
                num =>
                {
                    totalCount += num;
                });

            Assert.AreEqual(totalCount, 21);
        }

        #region Early Exit Tests

        [Test]
        public void ForEach_ActionisRunOnEachItemInListUntilFindsAValue3()
        {
            int totalCount = 0;
            var list = new List<int> { 1, 2, 3, 4, 5, 6 };

            // When the lambda returns a bool, false stops the loop after that item: 1 + 2 + 3 = 6,
            // and 4 to 6 are never visited.
            PtxUtils.Progress.Progress.Mgr.ForEach(list,
                num =>
                {
                    totalCount += num;
                    return num != 3;
                });

            Assert.AreEqual(totalCount, 6);
        }
        #endregion

        #region actions that performs actions on (item, progressSession)
        /// <summary>
        /// Test ForEach with no progress information and Action which should run 
        /// on every item in list.
        /// </summary>
        [Test]
        public void ForEach_SettingProgressTextEachTime_ActionisRunOnEachItemInList()
        {
            int totalCount = 0;
            var list = new List<int> { 1, 2, 3, 4, 5, 6 };

            // This overload passes the current session in with each item, so the action can set
            // the text shown while it runs.
            PtxUtils.Progress.Progress.Mgr.ForEach(list,
                (progress, num) =>
                {
                    progress.Text = num.ToString();
                    totalCount += num;
                });

            Assert.AreEqual(totalCount, 21);
        }

        #region Constants
        /// <summary>
        /// Max integer value.
        /// </summary>
        const int c_MaxValue = 10;
        /// <summary>
        /// Tolerance for comparing progress values.
        /// </summary>
        const double c_Delta = 1e-12;

        /// <summary>
        /// Text for Task 1
        /// </summary>
        const string c_Text1 = "test";
        #endregion

        #endregion

        #endregion
    }
}
