/*
 * Starts the Windows Forms message loop with a PostHandling form as its main window.
 */
using System;
using System.Windows.Forms;

namespace PostinVastaanotto
{
    static class Program
    {
        [STAThread]
        static void Main()
        {
            Application.Run(new PostHandling());
        }
    }
}
