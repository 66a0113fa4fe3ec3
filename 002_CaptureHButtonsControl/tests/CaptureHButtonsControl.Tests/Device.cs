using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Microsoft.Win32;

namespace CaptureHButtonsControl.Tests
{
    /// <summary>
    /// The stand-in device as the tests use it: its registry, its buttons and the windows it shows.
    /// </summary>
    static class Device
    {
        private const string ShellKeys = @"Software\Microsoft\Shell\Keys";

        static Device()
        {
            Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()));
        }

        /// <summary>
        /// Gives HKLM\Software\Microsoft\Shell\Keys these subkeys and no others.
        /// </summary>
        public static void Buttons(params string[] names)
        {
            Registry.LocalMachine.DeleteSubKeyTree(ShellKeys, false);
            using (RegistryKey keys = Registry.LocalMachine.CreateSubKey(ShellKeys))
            {
                foreach (string name in names)
                {
                    keys.CreateSubKey(name).Close();
                }
            }
        }

        /// <summary>
        /// Holds Shift and presses the key: the key messages go through the message filters as the
        /// message loop passes them on.
        /// </summary>
        public static void Press(Keys key)
        {
            Send(0x0100, Keys.ShiftKey);
            Send(0x0100, key);
            Send(0x0101, key);
            Send(0x0101, Keys.ShiftKey);
        }

        public static void Send(int msg, Keys key)
        {
            Message m = Message.Create(IntPtr.Zero, msg, new IntPtr((int)key), IntPtr.Zero);
            Application.FilterMessage(ref m);
        }

        /// <summary>
        /// Runs the action while a timer closes every modal box it shows; returns their captions.
        /// </summary>
        public static List<string> Boxes(Action action)
        {
            List<string> captions = new List<string>();
            using (Timer timer = new Timer())
            {
                timer.Interval = 50;
                timer.Tick += delegate
                {
                    foreach (Form box in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToList())
                    {
                        captions.Add(box.Text);
                        box.Close();
                    }
                };
                timer.Start();
                action();
            }
            return captions;
        }

        /// <summary>
        /// The trial notices that are open.
        /// </summary>
        public static List<Form> Notices()
        {
            return Application.OpenForms.Cast<Form>().Where(f => f.Text == "CaptureHButtons" && !f.IsDisposed).ToList();
        }
    }
}
