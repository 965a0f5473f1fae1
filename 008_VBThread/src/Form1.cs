/*
 * A Windows Forms window that runs one background counting thread and lets the user start it, read
 * its ThreadState, interrupt, suspend, stop or resume it, using six buttons. The worker counts
 * from 0 to 500. It writes each value to Label1 through Invoke and sleeps between steps. After
 * each control action, Label2 shows the ThreadState read at that moment. The field t is the state
 * the handlers share: Start puts a new worker in it, Stop and Interrupt clear it, and the other
 * handlers act on whatever it holds. Start stays disabled while a worker runs, and is enabled
 * again by the worker on normal exit or by Stop or Interrupt.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Threading;
using System.Windows.Forms;

namespace VBThread
{
    public class Form1 : Form
    {
        /// <summary>
        /// The current worker, or null before the first Start and after Stop or Interrupt; every
        /// handler except Start checks it for null before touching the thread.
        /// </summary>
        private Thread t;

        /// <summary>
        /// Each button field is reached through the property of the same name, whose setter moves
        /// the Click handler whenever the control is replaced.
        /// </summary>
        [AccessedThroughProperty("Button1")]
        private Button _Button1;

        [AccessedThroughProperty("Label1")]
        private Label _Label1;

        [AccessedThroughProperty("Button2")]
        private Button _Button2;

        [AccessedThroughProperty("Button3")]
        private Button _Button3;

        [AccessedThroughProperty("Label2")]
        private Label _Label2;

        [AccessedThroughProperty("Button4")]
        private Button _Button4;

        [AccessedThroughProperty("Button5")]
        private Button _Button5;

        [AccessedThroughProperty("Button6")]
        private Button _Button6;

        private Container components;

        /// <summary>
        /// Windows Forms needs a single-threaded apartment on the UI thread; Application.Run blocks
        /// until the form closes.
        /// </summary>
        [STAThread]
        public static void Main()
        {
            Application.Run(new Form1());
        }

        protected override void Dispose(bool disposing)
        {
            // The container is disposed only on an explicit Dispose, and only if it exists; the
            // base call then releases the form and its controls.
            if (disposing && this.components != null)
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        internal virtual Button Button1
        {
            get
            {
                return this._Button1;
            }
            // Synchronized locks on the form instance, so two assignments cannot interleave their
            // unhook and hook steps.
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // A fresh delegate still removes the one added earlier, because delegates compare
                // equal by target and method; unhooking the old button keeps it from still firing
                // Button1_Click after replacement.
                EventHandler handler = new EventHandler(this.Button1_Click);
                if (this._Button1 != null)
                {
                    this._Button1.Click -= handler;
                }
                this._Button1 = value;
                if (this._Button1 != null)
                {
                    this._Button1.Click += handler;
                }
            }
        }

        internal virtual Label Label1
        {
            get
            {
                return this._Label1;
            }
            // Labels have no events, so their setters only store the value.
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._Label1 = value;
            }
        }

        internal virtual Button Button2
        {
            get
            {
                return this._Button2;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // Same unhook-then-hook pattern, bound to Button2_Click; the setters below repeat
                // it for Button3 to Button6.
                EventHandler handler = new EventHandler(this.Button2_Click);
                if (this._Button2 != null)
                {
                    this._Button2.Click -= handler;
                }
                this._Button2 = value;
                if (this._Button2 != null)
                {
                    this._Button2.Click += handler;
                }
            }
        }

        internal virtual Button Button3
        {
            get
            {
                return this._Button3;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.Button3_Click);
                if (this._Button3 != null)
                {
                    this._Button3.Click -= handler;
                }
                this._Button3 = value;
                if (this._Button3 != null)
                {
                    this._Button3.Click += handler;
                }
            }
        }

        internal virtual Label Label2
        {
            get
            {
                return this._Label2;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._Label2 = value;
            }
        }

        internal virtual Button Button4
        {
            get
            {
                return this._Button4;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.Button4_Click);
                if (this._Button4 != null)
                {
                    this._Button4.Click -= handler;
                }
                this._Button4 = value;
                if (this._Button4 != null)
                {
                    this._Button4.Click += handler;
                }
            }
        }

        internal virtual Button Button5
        {
            get
            {
                return this._Button5;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.Button5_Click);
                if (this._Button5 != null)
                {
                    this._Button5.Click -= handler;
                }
                this._Button5 = value;
                if (this._Button5 != null)
                {
                    this._Button5.Click += handler;
                }
            }
        }

        internal virtual Button Button6
        {
            get
            {
                return this._Button6;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.Button6_Click);
                if (this._Button6 != null)
                {
                    this._Button6.Click -= handler;
                }
                this._Button6 = value;
                if (this._Button6 != null)
                {
                    this._Button6.Click += handler;
                }
            }
        }

        public Form1()
        {
            // Button Click handlers are wired by the property setters as InitializeComponent
            // assigns each control, so controls must be assigned through the properties, not the
            // fields.
            this.Load += new EventHandler(this.Form1_Load);
            this.Closing += new CancelEventHandler(this.Form1_Closing);
            this.InitializeComponent();
        }

        /// <summary>
        /// Creates the two labels and six buttons, places them, and adds them to the form inside
        /// SuspendLayout and ResumeLayout so layout runs once.
        /// </summary>
        [DebuggerStepThrough]
        private void InitializeComponent()
        {
			this.Label1 = new Label();
			this.Label2 = new Label();
			this.Button4 = new Button();
			this.Button5 = new Button();
			this.Button6 = new Button();
			this.Button1 = new Button();
			this.Button2 = new Button();
			this.Button3 = new Button();
			this.SuspendLayout();
			this.Label1.Location = new Point(16, 240);
			this.Label1.Name = "Label1";
			this.Label1.Size = new Size(256, 16);
			this.Label1.TabIndex = 1;
			this.Label1.Text = "Label1";
			this.Label2.Location = new Point(16, 192);
			this.Label2.Name = "Label2";
			this.Label2.Size = new Size(256, 32);
			this.Label2.TabIndex = 1;
			this.Label2.Text = "Label2";
			this.Button4.Location = new Point(16, 144);
			this.Button4.Name = "Button4";
			this.Button4.Size = new Size(112, 24);
			this.Button4.TabIndex = 0;
			this.Button4.Text = "Suspend";
			this.Button5.Location = new Point(160, 24);
			this.Button5.Name = "Button5";
			this.Button5.Size = new Size(112, 24);
			this.Button5.TabIndex = 0;
			this.Button5.Text = "Stop";
			this.Button6.Location = new Point(160, 64);
			this.Button6.Name = "Button6";
			this.Button6.Size = new Size(112, 24);
			this.Button6.TabIndex = 0;
			this.Button6.Text = "Resume";
			this.Button1.Location = new Point(16, 24);
			this.Button1.Name = "Button1";
			this.Button1.Size = new Size(112, 24);
			this.Button1.TabIndex = 0;
			this.Button1.Text = "Start";
			this.Button2.Location = new Point(16, 64);
			this.Button2.Name = "Button2";
			this.Button2.Size = new Size(112, 24);
			this.Button2.TabIndex = 0;
			this.Button2.Text = "ThreadState";
			this.Button3.Location = new Point(16, 104);
			this.Button3.Name = "Button3";
			this.Button3.Size = new Size(112, 24);
			this.Button3.TabIndex = 0;
			this.Button3.Text = "Interrupt";
			this.AutoScaleBaseSize = new Size(5, 13);
			this.ClientSize = new Size(292, 266);
			this.Controls.AddRange(new Control[] {
				this.Button6,
				this.Button5,
				this.Button4,
				this.Label2,
				this.Button2,
				this.Label1,
				this.Button1,
				this.Button3
			});
			this.Name = "Form1";
			this.Text = "Test VB Thread";
			this.ResumeLayout(false);
        }

        /// <summary>
        /// Runs on the worker thread and ends in one of three ways: the count finishes and the
        /// final Invoke runs, Interrupt is caught below, or Abort raises ThreadAbortException,
        /// which is not caught here, so the final Invoke is skipped.
        /// </summary>
        private void ThreadMethod()
        {
            // The loop runs for iteration = 0 through 500 inclusive, which is 501 iterations. At 50 ms
            // of sleep each, a full run takes at least about 25 seconds.
            long iteration = 0L;
            try
            {
                do
                {
                    // The labels belong to the window's thread, so the worker has it set them.
                    this.Invoke(new MethodInvoker(delegate
                    {
                        // Invoke waits for the window thread to run this, so the label shows
                        // iteration before it is incremented: 0 first, 500 last.
                        this.Label1.Text = "Thread itération " + iteration.ToString();
                        // Repaints at once instead of waiting for the next paint message.
                        this.Label1.Refresh();
                    }));
                    // The sleep and the wait in Invoke are where Interrupt takes effect, and the
                    // sleep sets the pace of the count.
                    Thread.Sleep(50);
                    // Checked arithmetic throws on overflow, which the loop never nears because it
                    // stops once the count passes 500.
                    iteration = checked(iteration + 1L);
                }
                while (iteration <= 500L);
            }
            catch (ThreadInterruptedException)
            {
                // Interrupt ends the worker here; its handler has enabled Start.
                return;
            }
            // Reached only when the loop completes, and enabling Start here lets the user launch a
            // new worker.
            this.Invoke(new MethodInvoker(delegate
            {
                this.Label1.Text = "Exiting Thread";
                this.Button1.Enabled = true;
            }));
        }

        /// <summary>
        /// Subscribed in the constructor; does nothing.
        /// </summary>
        private void Form1_Load(object sender, EventArgs e)
        {
        }

        private void Form1_Closing(object sender, CancelEventArgs e)
        {
            // The modal box appears before the worker is touched, and e.Cancel is left unset, so
            // the form always closes.
            Interaction.MsgBox("closing...", MsgBoxStyle.Information, "Info");
            if (!Information.IsNothing(this.t))
            {
                // Abort refuses a suspended worker, so it is resumed first.
                if ((this.t.ThreadState & System.Threading.ThreadState.Suspended) != 0)
                {
                    this.t.Resume();
                }
                // Abort raises ThreadAbortException in the worker, which ends it wherever it is.
                this.t.Abort();
            }
        }

        private void Button1_Click(object sender, EventArgs e)
        {
            // Each click creates a new thread and overwrites t; disabling Start right after means
            // only the worker's exit, Stop or Interrupt allows another.
            this.t = new Thread(new ThreadStart(this.ThreadMethod));
            this.t.Start();
            this.Button1.Enabled = false;
        }

        private void Button2_Click(object sender, EventArgs e)
        {
            if (!Information.IsNothing(this.t))
            {
                Interaction.MsgBox("Thread en cours...", MsgBoxStyle.Information, "Info");
				// The state is a set of flags; a worker in its 50 ms sleep usually reads
				// WaitSleepJoin, and a finished one reads Stopped.
				this.Label2.Text = "ThreadState : " + this.t.ThreadState.ToString();
            }
            else
            {
                Interaction.MsgBox("Pas de thread");
            }
        }

        private void Button3_Click(object sender, EventArgs e)
        {
            if (!Information.IsNothing(this.t))
            {
                // Interrupt only takes effect when the worker blocks in Sleep, Wait or Join. The
                // worker then receives ThreadInterruptedException at its next Sleep or Invoke, so the
                // state read below may still show the worker as running or sleeping.
                this.t.Interrupt();
				this.Label2.Text = "ThreadState : " + this.t.ThreadState.ToString();
				this.Button1.Enabled = true;
                // Once t is cleared, the other buttons treat the worker as gone, though it ends
                // only at its next Sleep or Invoke.
                this.t = null;
            }
        }

        private void Button4_Click(object sender, EventArgs e)
        {
            // A worker that has finished can no longer be suspended.
            if (!Information.IsNothing(this.t) && this.t.IsAlive)
            {
                // The worker halts at its next safe point and stays halted until Resume, Stop or
                // closing resumes it.
                this.t.Suspend();
				this.Label2.Text = "ThreadState : " + this.t.ThreadState.ToString();
            }
        }

        private void Button5_Click(object sender, EventArgs e)
        {
            if (!Information.IsNothing(this.t))
            {
                // Abort refuses a suspended worker, so it is resumed first.
                if ((this.t.ThreadState & System.Threading.ThreadState.Suspended) != 0)
                {
                    this.t.Resume();
                }
                this.t.Abort();
				// Read right after Abort, the state may still show AbortRequested, because the
				// worker stops only once the exception has unwound it.
				this.Label2.Text = "ThreadState : " + this.t.ThreadState.ToString();
                // Clearing t and enabling Start lets a new worker be created without touching the
                // aborted one.
                this.t = null;
				this.Button1.Enabled = true;
            }
        }

        private void Button6_Click(object sender, EventArgs e)
        {
            if (!Information.IsNothing(this.t))
            {
                try
                {
                    // Resume throws ThreadStateException if the worker is not suspended, and the
                    // catch absorbs that.
                    this.t.Resume();
					this.Label2.Text = "ThreadState : " + this.t.ThreadState.ToString();
                }
                catch (Exception ex)
                {
                    // The error is stored in the Visual Basic Err object and cleared at once, so a
                    // failed Resume leaves no visible trace and Label2 is not updated.
                    ProjectData.SetProjectError(ex);
                    ProjectData.ClearProjectError();
                }
            }
        }
    }
}
