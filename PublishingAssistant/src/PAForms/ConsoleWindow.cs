/*
 * Provides an interactive script console: text typed in the lower box is run through an
 * Interactive session, and the results appear in the read-only upper box. While any script code
 * runs, Console.Out is pointed at a writer over the output box and restored afterwards. As a
 * result, plain Console writes from scripts show up in the window. Submitted lines go into a
 * static history shared by every console window, which the Up and Down keys cycle through. A few
 * typed words clear the window or the history, or close the window, instead of running as code.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using PublishingAssistant.PAScripting;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.PAForms
{
    public class ConsoleWindow : Form
    {
        /// <summary>
        /// Static, so history survives closing the window and is shared by all instances; slot 0 is
        /// always the empty string, which gives the history cycle a blank entry.
        /// </summary>
        private static List<string> commands = new List<string> { "" };
        private static int LastCommandIndex
        {
            get
            {
                return commands.Count - 1;
            }
        }

        private IContainer components;
        private TableLayoutPanel tableLayoutPanel1;
        private RichTextBox textConsoleOutput;
        private RichTextBox textConsoleInput;

        protected Interactive Interactive { get; private set; }

        private string Input
        {
            get
            {
                return textConsoleInput.Text;
            }
            set
            {
                textConsoleInput.Text = value;
            }
        }

        public string Output
        {
            get
            {
                return textConsoleOutput.Text;
            }
            private set
            {
                textConsoleOutput.Text = value;
            }
        }

        private TextWriter FormerConsoleOut
        {
            get; set;
        }

        /// <summary>
        /// Position in the history while browsing; values outside 0..LastCommandIndex mean not
        /// browsing, and the arrow handlers wrap them back into range.
        /// </summary>
        private int SelectedCommandIndex
        {
            get; set;
        } = -1;

        //
        // Summary:
        //     Initialize a new console with the given starting script and imports
        //
        // Parameters:
        //   scriptCode:
        //     The initial text to print to the output console
        //
        //   useCaching:
        //     If true, methods will be cached after transpilation
        //
        //   sourcePaths:
        //     Paths to other cs files to compile with the script
        //
        //   baseDirectory:
        //     Specify the directory path to relative compiled source paths to
        //
        //   filePath:
        //     Sets the file path on the script which can also be the source for relative compiled
        //     source paths
        //
        //   assemblies:
        //     Additional assembiles to include when running the script
        //
        //   imports:
        //     Additional namespaces to import when running the script
        public ConsoleWindow(string scriptCode, bool useCaching, string[] sourcePaths, string baseDirectory, string filePath, Assembly[] assemblies, string[] imports)
        {
            this.InitializeComponent();
            using (var writer = new RichTextBoxWriter(this.textConsoleOutput, Encoding.UTF8))
            {
                // A null starting script is run as an empty one; writer.WriteLine is handed to the
                // session as its output callback.
                Interactive = new Interactive((scriptCode ?? ""), assemblies, imports, writer.WriteLine, useCaching, sourcePaths, baseDirectory, filePath);

                // Console.Out is redirected only for the duration of the starting script, then put
                // back.
                SetConsoleWriter(writer);
                Interactive.RunScript();
                UnsetConsoleWriter();

                this.ActiveControl = textConsoleInput;

                MoveOutputCursorToEnd();
            }
        }

        private void ClearInput()
        {
            Input = "";
        }

        private void ClearOutput()
        {
            Output = "";
        }

        private void ClearAll()
        {
            this.ClearInput();
            this.ClearOutput();
            this.SelectedCommandIndex = -1;
        }

        /// <summary>
        /// Steps backwards through history, wrapping to the newest entry; with history ["", "a",
        /// "b"] and index 0, Up gives -1, wraps to 2 and shows "b".
        /// </summary>
        private void HandleUpArrow(KeyEventArgs e)
        {
            e.Handled = true;
            e.SuppressKeyPress = true;

            if (commands.Count == 0)
                commands.Add("");

            this.SelectedCommandIndex--;
            if (SelectedCommandIndex < 0 || SelectedCommandIndex > LastCommandIndex)
                this.SelectedCommandIndex = LastCommandIndex;

            this.Input = commands[SelectedCommandIndex];

            MoveCursorToEnd(textConsoleOutput);
            MoveCursorToEnd(textConsoleInput);
        }

        /// <summary>
        /// Steps forwards through history, wrapping past the newest entry to slot 0; with ["", "a",
        /// "b"] and index 2, Down gives 3, wraps to 0 and shows the blank entry.
        /// </summary>
        private void HandleDownArrow(KeyEventArgs e)
        {
            e.Handled = true;
            e.SuppressKeyPress = true;

            if (commands.Count == 0)
                commands.Add("");

            this.SelectedCommandIndex++;
            if (SelectedCommandIndex < 0)
                this.SelectedCommandIndex = LastCommandIndex;
            else if (SelectedCommandIndex > LastCommandIndex)
                this.SelectedCommandIndex = 0;

            this.Input = commands[SelectedCommandIndex];

            MoveCursorToEnd(textConsoleOutput);
            MoveCursorToEnd(textConsoleInput);
        }

        /// <summary>
        /// Matches the control words after lower-casing and trimming, so " CLEAR " also clears;
        /// none of them is stored in history.
        /// </summary>
        private void HandleReturn(KeyEventArgs e)
        {
            e.Handled = true;
            e.SuppressKeyPress = true;

            string lowerTrimmedInput = Input.ToLower().Trim();
            switch (lowerTrimmedInput)
            {
                case "clear":
                    ClearAll();
                    return;
                case "clear commands":
                    ResetCommands();
                    return;
                case "q":
                    this.Close();
                    this.Dispose();
                    return;
            }

            commands.Add(Input);
            // Resets browsing so the next Up wraps to the newest entry, which is the command just
            // added.
            SelectedCommandIndex = 0;

            using (var writer = new RichTextBoxWriter(this.textConsoleOutput, Encoding.UTF8))
            {
                // Echoes the command into the output before its results.
                writer.WriteLine(Input);
            }

            RunCode(Input);
            this.ClearInput();
        }

        /// <summary>
        /// Runs code in the existing session, so earlier definitions stay available, with
        /// Console.Out captured into the output box.
        /// </summary>
        private void RunCode(string code)
        {
            using (var writer = new RichTextBoxWriter(this.textConsoleOutput, Encoding.UTF8))
            {
                SetConsoleWriter(writer);
                Interactive.ContinueWithCode(code);
                UnsetConsoleWriter();
            }

            MoveCursorToEnd(textConsoleInput);
            MoveCursorToEnd(textConsoleOutput);
        }

        /// <summary>
        /// Saves the current Console.Out so UnsetConsoleWriter can restore it; calls must be
        /// paired, since a second Set overwrites the saved writer.
        /// </summary>
        private void SetConsoleWriter(TextWriter writer)
        {
            FormerConsoleOut = Console.Out;
            Console.SetOut(writer);
        }

        private void UnsetConsoleWriter()
        {
            // Falls back to a new writer over standard output if nothing was saved.
            Console.SetOut(FormerConsoleOut ?? new StreamWriter(Console.OpenStandardOutput()));
        }

        /// <summary>
        /// Replaces Console.Out without saving the previous writer, so a later UnsetConsoleWriter
        /// does not undo it.
        /// </summary>
        public void SetStdOut()
        {
            Console.SetOut(new StreamWriter(Console.OpenStandardOutput()));
        }

        public void SetInteractive(Interactive interactive)
        {
            Interactive = interactive;
        }

        /// <summary>
        /// Puts the caret after the last character and scrolls to it; selection is skipped for an
        /// empty box.
        /// </summary>
        static private void MoveCursorToEnd(RichTextBox textBox)
        {
            if (textBox.Text.Length > 0)
                textBox.Select(textBox.Text.Length, 0);
            textBox.ScrollToCaret();
        }

        private void MoveOutputCursorToEnd()
        {
            MoveCursorToEnd(this.textConsoleOutput);
        }

        private void textConsoleInput_KeyDown(object sender, KeyEventArgs e)
        {
            // Shift+Return is not handled here, so the box inserts a newline and multi-line input
            // can be typed.
            if (e.KeyValue == 13 && !e.Shift) // Return
            {
                this.HandleReturn(e);
            }
            else if (e.KeyCode == Keys.Up && !e.Control) // Up Arrow
            {
                this.HandleUpArrow(e);
            }
            else if (e.KeyCode == Keys.Down && !e.Control) // Down Arrow
            {
                this.HandleDownArrow(e);
            }
            else
            {
                // Any other key leaves browsing; the index becomes one past the last entry, so Up
                // next shows the newest command and Down wraps to slot 0.
                this.SelectedCommandIndex = LastCommandIndex + 1;
            }
        }

        /// <summary>
        /// Replaces the shared list, clearing history for every open console window, and restores
        /// the blank slot 0.
        /// </summary>
        private static void ResetCommands()
        {
            commands = new List<string> { "" };
        }

        /// <summary>
        /// Appends one line to the output box directly, without redirecting Console.Out.
        /// </summary>
        public void WriteLine(string s)
        {
            using (var writer = new RichTextBoxWriter(this.textConsoleOutput, Encoding.UTF8))
            {
                writer.WriteLine(s);
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
                components.Dispose();
            base.Dispose(disposing);
        }

        /// <summary>
        /// Stacks a read-only output box over the input box at roughly three to one in height; only
        /// the input box's KeyDown is wired, and it drives all interaction.
        /// </summary>
        private void InitializeComponent()
        {
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.textConsoleOutput = new System.Windows.Forms.RichTextBox();
            this.textConsoleInput = new System.Windows.Forms.RichTextBox();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.AutoScroll = true;
            this.tableLayoutPanel1.AutoSize = true;
            this.tableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.tableLayoutPanel1.ColumnCount = 1;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel1.Controls.Add(this.textConsoleOutput, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.textConsoleInput, 0, 1);
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.ForeColor = System.Drawing.Color.Black;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 2;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 74.74747F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.25253F));
            this.tableLayoutPanel1.Size = new System.Drawing.Size(952, 594);
            this.tableLayoutPanel1.TabIndex = 0;
            // 
            // textConsoleOutput
            // 
            this.textConsoleOutput.BackColor = System.Drawing.Color.Black;
            this.textConsoleOutput.Dock = System.Windows.Forms.DockStyle.Fill;
            this.textConsoleOutput.Font = new System.Drawing.Font("Consolas", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.textConsoleOutput.ForeColor = System.Drawing.Color.White;
            this.textConsoleOutput.Location = new System.Drawing.Point(3, 3);
            this.textConsoleOutput.Name = "textConsoleOutput";
            this.textConsoleOutput.ReadOnly = true;
            this.textConsoleOutput.Size = new System.Drawing.Size(946, 437);
            this.textConsoleOutput.TabIndex = 5;
            this.textConsoleOutput.Text = "";
            // 
            // textConsoleInput
            // 
            this.textConsoleInput.BackColor = System.Drawing.Color.Black;
            this.textConsoleInput.Cursor = System.Windows.Forms.Cursors.IBeam;
            this.textConsoleInput.Dock = System.Windows.Forms.DockStyle.Fill;
            this.textConsoleInput.Font = new System.Drawing.Font("Consolas", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.textConsoleInput.ForeColor = System.Drawing.Color.FromArgb(224, 224, 224);
            this.textConsoleInput.Location = new System.Drawing.Point(3, 446);
            this.textConsoleInput.Name = "textConsoleInput";
            this.textConsoleInput.Size = new System.Drawing.Size(946, 145);
            this.textConsoleInput.TabIndex = 4;
            this.textConsoleInput.Text = "";
            this.textConsoleInput.KeyDown += new System.Windows.Forms.KeyEventHandler(this.textConsoleInput_KeyDown);
            // 
            // ConsoleWindow
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(952, 594);
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "ConsoleWindow";
            this.Text = "ConsoleWindow";
            this.tableLayoutPanel1.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
