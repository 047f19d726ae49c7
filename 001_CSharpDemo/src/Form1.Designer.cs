using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
namespace CSharp_Demo
{
	public partial class Form1 : System.Windows.Forms.Form
{
	internal System.Windows.Forms.Button Button15;
	internal System.Windows.Forms.Button Button14;
	internal System.Windows.Forms.Button Button13;
	internal System.Windows.Forms.Button Button12;
	internal System.Windows.Forms.Button Button11;
	internal System.Windows.Forms.Button Button10;
	internal System.Windows.Forms.Button Button9;
	internal System.Windows.Forms.Button Button8;
	internal System.Windows.Forms.Button Button7;
	internal System.Windows.Forms.ListView ListView1;
	internal System.Windows.Forms.Button Button6;
	internal System.Windows.Forms.DataGrid DataGrid1;
	internal System.Windows.Forms.Button Button5;
	internal System.Windows.Forms.Button Button4;
	internal System.Windows.Forms.Button Button3;
	internal System.Windows.Forms.Button Button2;
	internal System.Windows.Forms.Button Button1;
	private  System.ComponentModel.IContainer components = null;
	public Form1()
	{
	   InitializeComponent();
	}
	protected override void Dispose(bool disposing)
	{
	   if (disposing && components != null) {
	      components.Dispose();
	   }
	   base.Dispose(disposing);
	}
	private void InitializeComponent()
	{
	   this.Button15 = new System.Windows.Forms.Button();
	   this.Button14 = new System.Windows.Forms.Button();
	   this.Button13 = new System.Windows.Forms.Button();
	   this.Button12 = new System.Windows.Forms.Button();
	   this.Button11 = new System.Windows.Forms.Button();
	   this.Button10 = new System.Windows.Forms.Button();
	   this.Button9 = new System.Windows.Forms.Button();
	   this.Button8 = new System.Windows.Forms.Button();
	   this.Button7 = new System.Windows.Forms.Button();
	   this.ListView1 = new System.Windows.Forms.ListView();
	   this.Button6 = new System.Windows.Forms.Button();
	   this.DataGrid1 = new System.Windows.Forms.DataGrid();
	   this.Button5 = new System.Windows.Forms.Button();
	   this.Button4 = new System.Windows.Forms.Button();
	   this.Button3 = new System.Windows.Forms.Button();
	   this.Button2 = new System.Windows.Forms.Button();
	   this.Button1 = new System.Windows.Forms.Button();
	   this.button16 = new System.Windows.Forms.Button();
	   ((System.ComponentModel.ISupportInitialize)(this.DataGrid1)).BeginInit();
	   this.SuspendLayout();
	   //Button15
	   this.Button15.Location = new System.Drawing.Point(301, 186);
	   this.Button15.Name = "Button15";
	   this.Button15.Size = new System.Drawing.Size(226, 21);
	   this.Button15.TabIndex = 34;
	   this.Button15.Text = "Delete Object";
	   this.Button15.UseVisualStyleBackColor = true;
	   this.Button15.Click += new System.EventHandler(this.Button15_Click);
	   //Button14
	   this.Button14.Location = new System.Drawing.Point(301, 159);
	   this.Button14.Name = "Button14";
	   this.Button14.Size = new System.Drawing.Size(226, 21);
	   this.Button14.TabIndex = 33;
	   this.Button14.Text = "CreateBlockAttributeArray()";
	   this.Button14.UseVisualStyleBackColor = true;
	   this.Button14.Click += new System.EventHandler(this.Button14_Click);
	   //Button13
	   this.Button13.Location = new System.Drawing.Point(301, 127);
	   this.Button13.Name = "Button13";
	   this.Button13.Size = new System.Drawing.Size(226, 21);
	   this.Button13.TabIndex = 32;
	   this.Button13.Text = "Create DXF File";
	   this.Button13.UseVisualStyleBackColor = true;
	   this.Button13.Click += new System.EventHandler(this.Button13_Click);
	   //Button12
	   this.Button12.Location = new System.Drawing.Point(303, 99);
	   this.Button12.Name = "Button12";
	   this.Button12.Size = new System.Drawing.Size(226, 21);
	   this.Button12.TabIndex = 31;
	   this.Button12.Text = "Set Layer State";
	   this.Button12.UseVisualStyleBackColor = true;
	   this.Button12.Click += new System.EventHandler(this.Button12_Click);
	   //Button11
	   this.Button11.Location = new System.Drawing.Point(303, 69);
	   this.Button11.Name = "Button11";
	   this.Button11.Size = new System.Drawing.Size(228, 23);
	   this.Button11.TabIndex = 30;
	   this.Button11.Text = "FindAndReplaceText()";
	   this.Button11.UseVisualStyleBackColor = true;
	   this.Button11.Click += new System.EventHandler(this.Button11_Click);
	   //Button10
	   this.Button10.Location = new System.Drawing.Point(302, 39);
	   this.Button10.Name = "Button10";
	   this.Button10.Size = new System.Drawing.Size(228, 23);
	   this.Button10.TabIndex = 29;
	   this.Button10.Text = "FindAndReplaceBlockAttributes()";
	   this.Button10.UseVisualStyleBackColor = true;
	   this.Button10.Click += new System.EventHandler(this.Button10_Click);
	   //Button9
	   this.Button9.Location = new System.Drawing.Point(302, 12);
	   this.Button9.Name = "Button9";
	   this.Button9.Size = new System.Drawing.Size(228, 21);
	   this.Button9.TabIndex = 28;
	   this.Button9.Text = "Find and Replace Text Values";
	   this.Button9.UseVisualStyleBackColor = true;
	   this.Button9.Click += new System.EventHandler(this.Button9_Click);
	   //Button8
	   this.Button8.Location = new System.Drawing.Point(11, 183);
	   this.Button8.Name = "Button8";
	   this.Button8.Size = new System.Drawing.Size(280, 26);
	   this.Button8.TabIndex = 27;
	   this.Button8.Text = "Find and Replace Block Attribute Values";
	   this.Button8.UseVisualStyleBackColor = true;
	   this.Button8.Click += new System.EventHandler(this.Button8_Click);
	   //Button7
	   this.Button7.Location = new System.Drawing.Point(322, 516);
	   this.Button7.Name = "Button7";
	   this.Button7.Size = new System.Drawing.Size(207, 21);
	   this.Button7.TabIndex = 26;
	   this.Button7.Text = "Update Block Attribute Values";
	   this.Button7.UseVisualStyleBackColor = true;
	   this.Button7.Click += new System.EventHandler(this.Button7_Click);
	   //ListView1
	   this.ListView1.Location = new System.Drawing.Point(11, 215);
	   this.ListView1.Name = "ListView1";
	   this.ListView1.Size = new System.Drawing.Size(480, 136);
	   this.ListView1.TabIndex = 25;
	   this.ListView1.UseCompatibleStateImageBehavior = false;
	   this.ListView1.View = System.Windows.Forms.View.Details;
	   //Button6
	   this.Button6.Location = new System.Drawing.Point(11, 156);
	   this.Button6.Name = "Button6";
	   this.Button6.Size = new System.Drawing.Size(280, 23);
	   this.Button6.TabIndex = 24;
	   this.Button6.Text = "Populate a DataGrid Control";
	   this.Button6.Click += new System.EventHandler(this.Button6_Click);
	   //DataGrid1
	   this.DataGrid1.DataMember = "";
	   this.DataGrid1.HeaderForeColor = System.Drawing.SystemColors.ControlText;
	   this.DataGrid1.Location = new System.Drawing.Point(11, 367);
	   this.DataGrid1.Name = "DataGrid1";
	   this.DataGrid1.Size = new System.Drawing.Size(520, 152);
	   this.DataGrid1.TabIndex = 23;
	   //Button5
	   this.Button5.Location = new System.Drawing.Point(11, 127);
	   this.Button5.Name = "Button5";
	   this.Button5.Size = new System.Drawing.Size(280, 23);
	   this.Button5.TabIndex = 22;
	   this.Button5.Text = "Populate a ListView Control";
	   this.Button5.Click += new System.EventHandler(this.Button5_Click);
	   //Button4
	   this.Button4.Location = new System.Drawing.Point(11, 98);
	   this.Button4.Name = "Button4";
	   this.Button4.Size = new System.Drawing.Size(280, 23);
	   this.Button4.TabIndex = 21;
	   this.Button4.Text = "Create CSV (Text) File";
	   this.Button4.Click += new System.EventHandler(this.Button4_Click);
	   //Button3
	   this.Button3.Location = new System.Drawing.Point(11, 69);
	   this.Button3.Name = "Button3";
	   this.Button3.Size = new System.Drawing.Size(280, 23);
	   this.Button3.TabIndex = 20;
	   this.Button3.Text = "Create HTML File";
	   this.Button3.Click += new System.EventHandler(this.Button3_Click);
	   //Button2
	   this.Button2.Location = new System.Drawing.Point(11, 40);
	   this.Button2.Name = "Button2";
	   this.Button2.Size = new System.Drawing.Size(280, 23);
	   this.Button2.TabIndex = 19;
	   this.Button2.Text = "Create Excel Workbook of Block Values";
	   this.Button2.Click += new System.EventHandler(this.Button2_Click);
	   //Button1
	   this.Button1.Location = new System.Drawing.Point(11, 11);
	   this.Button1.Name = "Button1";
	   this.Button1.Size = new System.Drawing.Size(280, 23);
	   this.Button1.TabIndex = 18;
	   this.Button1.Text = "Create Excel Workbook of Block Attribute Values";
	   this.Button1.Click += new System.EventHandler(this.Button1_Click);
	   //button16
	   this.button16.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F,System.Drawing.FontStyle.Bold,System.Drawing.GraphicsUnit.Point,(byte)(0));
	   this.button16.Location = new System.Drawing.Point(50, 516);
	   this.button16.Name = "button16";
	   this.button16.Size = new System.Drawing.Size(94, 31);
	   this.button16.TabIndex = 35;
	   this.button16.Text = "Buy Now";
	   this.button16.UseVisualStyleBackColor = true;
	   this.button16.Click += new System.EventHandler(this.button16_Click);
	   //Form1
	   this.AutoScaleDimensions = new System.Drawing.SizeF(6F,13F);
	   this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
	   this.ClientSize = new System.Drawing.Size(542,549);
	   this.Controls.Add(this.button16);
	   this.Controls.Add(this.Button15);
	   this.Controls.Add(this.Button14);
	   this.Controls.Add(this.Button13);
	   this.Controls.Add(this.Button12);
	   this.Controls.Add(this.Button11);
	   this.Controls.Add(this.Button10);
	   this.Controls.Add(this.Button9);
	   this.Controls.Add(this.Button8);
	   this.Controls.Add(this.Button7);
	   this.Controls.Add(this.ListView1);
	   this.Controls.Add(this.Button6);
	   this.Controls.Add(this.DataGrid1);
	   this.Controls.Add(this.Button5);
	   this.Controls.Add(this.Button4);
	   this.Controls.Add(this.Button3);
	   this.Controls.Add(this.Button2);
	   this.Controls.Add(this.Button1);
	   this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
	   this.MaximizeBox = false;
	   this.Name = "Form1";
	   this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
	   this.Text = "DWG Data Miner .NET Demo - C#";
	   this.Load += new System.EventHandler(this.Form1_Load);
	   ((System.ComponentModel.ISupportInitialize)(this.DataGrid1)).EndInit();
	   this.ResumeLayout(false);
	}
}

}
