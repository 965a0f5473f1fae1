/*
 * Runs a Windows Forms window whose button exercises the CCercle class and writes the results into
 * a multiline text box. Main starts the form, and InitializeComponent builds both controls and
 * wires the button's Click to Button1_Click. The handler creates a circle, reassigns its X, Y and
 * Rayon, calls GetInfo and Display, then builds a second circle from the first. Each step adds a
 * line to the text box, and any exception ends the sequence with a message box.
 */
using Point;
using Cercle;
using System;
using System.Drawing;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace TestPointCercle
{
	/// <summary>
	/// Description résumée de Form1.
	/// </summary>
	public class Form1 : System.Windows.Forms.Form
	{
		/// <summary>
		/// Variable nécessaire au concepteur.
		/// </summary>
		private System.ComponentModel.Container components = null;
		internal virtual System.Windows.Forms.Button Button1
		{
			get
			{
				return _Button1;
			}
		}
		private System.Windows.Forms.Button _Button1;
		
		internal virtual System.Windows.Forms.TextBox TextBox1
		{
			get
			{
				return _TextBox1;
			}
			// Synchronized makes the setter take a lock on the form instance while it runs.
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_TextBox1 = value;
			}
		}
		private System.Windows.Forms.TextBox _TextBox1;
		public Form1()
		{
			//
			// Requis pour la prise en charge du concepteur Windows Form
			//
			InitializeComponent();
		}
		/// <summary>
		/// Point d'entrée principal de l'application.
		/// </summary>
		[STAThread()]
		public static void Main() 
		{
			Application.Run(new Form1());
		}
		/// <summary>
		/// Nettoyage des ressources utilisées.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				// components stays null here because InitializeComponent never assigns it.
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		#region Code généré par le Concepteur Windows Form
		/// <summary>
		/// Méthode requise pour la prise en charge du concepteur - ne modifiez pas
		/// le contenu de cette méthode avec l'éditeur de code.
		/// </summary>
		[System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
			this._Button1 = new System.Windows.Forms.Button();
			this._TextBox1 = new System.Windows.Forms.TextBox();
			this.SuspendLayout();
			// 
			// Button1
			// 
			this._Button1.Location = new System.Drawing.Point(16, 16);
			this._Button1.Name = "Button1";
			this._Button1.Size = new System.Drawing.Size(96, 32);
			this._Button1.TabIndex = 0;
			this._Button1.Text = "Test...";
			this._Button1.Click += new System.EventHandler(this.Button1_Click);
			// 
			// TextBox1
			// 
			this._TextBox1.Location = new System.Drawing.Point(16, 64);
			this._TextBox1.Multiline = true;
			this._TextBox1.Name = "TextBox1";
			this._TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
			this._TextBox1.Size = new System.Drawing.Size(248, 176);
			this._TextBox1.TabIndex = 1;
			this._TextBox1.Text = "TextBox1";
			// 
			// Form1
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(292, 266);
			this.Controls.Add(this._TextBox1);
			this.Controls.Add(this._Button1);
			this.Name = "Form1";
			this.Text = "Test Point/Cercle";
			this.ResumeLayout(false);
		}
		#endregion

		/// <summary>
		/// Replaces the text box content, then appends one line per step, so the box shows how far
		/// the test got.
		/// </summary>
		private void Button1_Click(object sender, System.EventArgs e)
		{
			Cercle.CCercle A, B;

            try
            {
                A = new Cercle.CCercle(1, 2, 3);
                TextBox1.Text = "Création OK : " + A.X + " , " + 
                A.Y.ToString() + " , " + A.Rayon;
                A.X = 8;
                A.Y = 2;
                A.Rayon = 63;
                // The appends use "\r\n" because a multiline TextBox breaks lines on that pair.
                TextBox1.Text = TextBox1.Text + "\r\n" + 
                "Affectation OK : " + A.X + " , " + A.Y + " , " + A.Rayon;
                TextBox1.Text = TextBox1.Text + "\r\n" +
                "GetInfo : " + A.GetInfo();
                A.Display();
                
                // B is built from A after A became 8, 2, 63, so the next line shows what
                // CCercle(A) kept from those values.
                B = new Cercle.CCercle(A);
                // Appending a bare "\r\n" leaves a blank line between A's results and B's.
                TextBox1.Text = TextBox1.Text + "\r\n";
                TextBox1.Text = TextBox1.Text + "\r\n" + 
                "Affectation OK : " + B.X + " , " + B.Y + 
                " , " + B.Rayon;

            }
            catch (Exception exc)
            {
                // Lines written before the failure stay in the text box, and the remaining steps
                // are skipped.
                Interaction.MsgBox(exc.Message);
            }
		}
	}
}
