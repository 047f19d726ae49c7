/*
 * Starts the Windows Forms application, running Form1 until that window closes.
 */
using System;
using System.Windows.Forms;

namespace CSharp_Demo
{
static class Program
{
	[STAThread]
	static void Main()
	{
	   Application.Run(new Form1());
	}
}

}
