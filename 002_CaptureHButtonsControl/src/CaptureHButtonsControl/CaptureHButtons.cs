using System;
using OpenNETCF.Win32;
using Microsoft.WindowsCE.Forms;
using System.ComponentModel;
using System.Windows.Forms;


namespace CaptureHButtonsControl
{
    /// <summary>
    /// Summary description for CaptureHButtons.
    /// </summary>
    public sealed class CaptureHButtons : Component
    {
        /// <summary>
        /// Any one of these five keys passed to SetLicense marks the component as licensed. The
        /// comparison is exact and case-sensitive.
        /// </summary>
        private const string License1 = "<license-key-1>";
        private const string License2 = "<license-key-2>";
        private const string License3 = "<license-key-3>";  
        private const string License4 = "<license-key-4>";
        private const string License5 = "<license-key-5>";
	
        /// <summary>
        /// The hidden message window owns every hotkey registration: its handle is the target of
        /// RegisterHotKey, and its registered_buttons list records which codes this component
        /// holds.
        /// </summary>
        private HButtonsMessageWindow mWnd;
        private bool verified;
        /// <summary>
        /// Set once the trial form has been shown. The press reminder in mWnd_HotKeyPressed clears
        /// it, so the next register call shows the form again.
        /// </summary>
        private bool AlreadyDisplayedTrial;
        /// <summary>
        /// Counts forwarded presses. On the eleventh press a reminder is shown and the count starts
        /// over.
        /// </summary>
        private int ButtonCount;
	    public delegate void CapturedButtonEventHandler(int KeyCode, int Param);
        private CapturedButtonEventHandler OurEventhandler;

        public CaptureHButtons()
        {
			
            
            mWnd = new HButtonsMessageWindow();
            mWnd.HotKeyPressed += new HButtonsMessageWindow.HotKeyPressedEventHandler(mWnd_HotKeyPressed);
        }

        
        [System.Runtime.InteropServices.DllImport("aygshell.dll", SetLastError = true)]
        static extern bool SHSetAppKeyWndAssoc(
            byte bVk,               
            // Virtual key to be associated with a window
            IntPtr hWnd
            // Window handle of the window to receive hardware key-press messages.
        );
        
        
        [System.Runtime.InteropServices.DllImport("coredll.dll", SetLastError = true)]
        private static extern bool RegisterHotKey(IntPtr hWnd, int id, KeyModifiers Modifiers, int key);
        [System.Runtime.InteropServices.DllImport("coredll.dll", SetLastError = true)]
        private static extern bool UnregisterHotKey(IntPtr hWnd, int id);


        private bool disposed = false;

        /// <summary>
        /// The finalizer passes false, so only the disposed flag is set. Hotkeys and the message
        /// window are released only through Dispose().
        /// </summary>
        ~CaptureHButtons()
        {
            Dispose(false);
        }

        public new void Dispose()
        {
            Dispose(true);
            // Take yourself off the Finalization queue 
            // to prevent finalization code for this object
            // from executing a second time.
            GC.SuppressFinalize(this);
        }
        protected override void Dispose(bool disposing)
        {
            // Check to see if Dispose has already been called.
            if (!this.disposed)
            {
                // If disposing equals true, dispose all managed 
                // and unmanaged resources.
                if (disposing)
                {
					// Unregistering uses mWnd.Hwnd, so it must happen before mWnd is disposed.
					if( mWnd.registered_buttons.Count > 0)
					{
						// cleanup any hangling buttons
						this.UnregisterAllButtons();
					}

					// The list is cleared whether or not every unregister call succeeded.
					mWnd.registered_buttons.Clear();
                    mWnd.Dispose();


                }

                // Note that this is not thread safe.
                // Another thread could start disposing the object
                // after the managed resources are disposed,
                // but before the disposed flag is set to true.
                // If thread safety is necessary, it must be
                // implemented by the client.
            }
            disposed = true;
			
            // Call Dispose in the base class.
            base.Dispose(disposing);
        }
        

        
        /// <summary>
        /// Name is not checked; only the key decides. A non-matching key sets verified back to
        /// false, so a later bad call undoes an earlier good one.
        /// </summary>
        public bool SetLicense(string Name, string license)
        {
            if(license == License1)
            {
                verified = true;
                return true;
            }

            if (license == License2)
            {
                verified = true;
                return true;
            }

            if (license == License3)
            {
                verified = true;
                return true;
            }

            if (license == License4)
            {
                verified = true;
                return true;
            }

            if (license == License5)
            {
                verified = true;
                return true;
            }

            verified = false;
            return false;
        }
        
        /// <summary>
        /// Registers every button listed under HKLM\Software\Microsoft\Shell\Keys. Returns false if
        /// any RegisterHotKey call failed. Buttons that did register stay registered and recorded.
        /// </summary>
        public bool RegisterAllButtons()
        {
            bool iError =false;
            // Get list sub key parms to key HKLM\Software\Microsoft\Shell\Keys
            RegistryKey rk = Registry.LocalMachine.OpenSubKey("Software\\Microsoft\\Shell\\Keys", false);
            string[] keys = rk.GetSubKeyNames();

            int keypos;
            int hex;

            // The trial form is non-modal and does not stop registration. It appears once until a
            // press reminder clears AlreadyDisplayedTrial.
            if( (verified == false) && (AlreadyDisplayedTrial == false))
            {
                AlreadyDisplayedTrial = true;
                Form1 f = new Form1();
                f.Show();
                f.BringToFront();
                f.Refresh();
            }



            // A subkey name that starts with "40" is read as hex from just after that "40". For
            // example, "40C1" gives 0xC1 = 193. Other names are skipped.
            try
            {
                for (int cnt = 0; cnt < rk.SubKeyCount; cnt++)
                {

                //home key = 0000-806E
                // 806F starts 40,41-4000,4001-403F,403E
            
                // Find hex keys that start with 40
                    keypos = keys[cnt].IndexOf("40");
                    if ( keypos == 0)
                    {
                        // Convert form hex to dec
                        hex = System.Int32.Parse(keys[cnt].Substring(keypos +2, keys[cnt].Length - keypos - 2), System.Globalization.NumberStyles.HexNumber);
                        //Register the device as active through
                        // returns 0 pass, 1401 registered already, 1407 non existant.
                        bool  bval;
                        // Modifiers are Shift|Modkeyup = 0x04|0x1000 = 0x1004. The id equals the key
                        // code, so WM_HOTKEY's WParam is the code that the list lookups expect.
                        bval = RegisterHotKey(mWnd.Hwnd, hex, KeyModifiers.Shift |  KeyModifiers.Modkeyup, hex);
                        if( bval == true)
                        {
                            // BinarySearch with a null comparer needs ascending order, so the list is
                            // re-sorted after each add. The search also keeps a code from being
                            // recorded twice.
                            if( mWnd.registered_buttons.BinarySearch(0, mWnd.registered_buttons.Count, hex, null) < 0 )
                            {
                                mWnd.registered_buttons.Add(hex);
                                mWnd.registered_buttons.Sort();
                            }
                        }
                        else
                        {
                            iError = true;
                        }
                    }
                }
            }
            finally
            {
                rk.Close();
            }

            if(iError == true)
            {
                return false;
            }
            else
            {
                return true;
            }

        }

        /// <summary>
        /// Tries every recorded code even after a failure, and returns false if any call failed.
        /// The list is left unchanged.
        /// </summary>
        public bool UnregisterAllButtons()
        {
            bool iError =false;
            if(mWnd.registered_buttons.Count > 0)
            {
                for(int cnt =0; cnt < mWnd.registered_buttons.Count; cnt++)
                {
                    bool bval = UnregisterHotKey(mWnd.Hwnd, (int)mWnd.registered_buttons[cnt]);
                    if(bval == false)
                    {
                        iError = true;
                    }
                }
            }

            if(iError == true)
            {
                return false;
            }
            else
            {
                return true;
            }
        }

        // KeyCode - Decimal representation for button key code, if the key passed doesn't exist
        // UnRegistered button is returned false. This and register are binary list dependant on this portion
        // of code.  Scanning through registry to determine active keys reduces accidental hangling button
        // creation.  Helps wipe the slate clean after an install.
        public bool RegisterButton(int KeyCode)
        {
            // Same one-time trial form as in RegisterAllButtons.
            if( (verified == false) && (AlreadyDisplayedTrial == false))
            {
                AlreadyDisplayedTrial = true;
                 Form1 f = new Form1();
				f.Show();
				f.BringToFront();
				f.Refresh();
            }

            // On failure nothing is recorded, and RegisterHotKey's result is returned.
            bool bval = RegisterHotKey(mWnd.Hwnd, KeyCode, KeyModifiers.Shift |  KeyModifiers.Modkeyup, KeyCode);
            if( bval == true)
            {
                if( mWnd.registered_buttons.BinarySearch(0, mWnd.registered_buttons.Count, KeyCode, null) < 0)
                {
                    mWnd.registered_buttons.Add(KeyCode);
                    mWnd.registered_buttons.Sort();
                }
            }
            return bval;
        }


        // KeyCode - Decimal representation for button key code, if the key passed doesn't exist
        // UnRegistered button is returned false. This and register are binary list dependant on this portion
        // of code.  Scanning through registry to determine active keys reduces accidental hangling button
        // creation.  Helps wipe the slate clean after an install.
        public bool UnregisterButton(int KeyCode)
        {
            // Codes not recorded here are refused without a system call, so hotkeys held by others
            // are not unregistered.
            int binary_pos = mWnd.registered_buttons.BinarySearch(0, mWnd.registered_buttons.Count, KeyCode, null);
            if( binary_pos < 0)
            {
                return false;
            }

            bool bval = UnregisterHotKey(mWnd.Hwnd, KeyCode);
            if(bval == true)
            {
                // binary_pos is still valid because the list has not changed since the search.
                // Removing by index keeps the order.
                mWnd.registered_buttons.RemoveAt(binary_pos);
            }
            return bval;
        }
        
        // Event listener
        public event CapturedButtonEventHandler RegisteredButtonPressed
        {
            // Synchronized locks this instance around add and remove.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] 
            add
            {
                OurEventhandler+= value;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                OurEventhandler-= value;
            }
        }

        // A key was pressed notify the event listener
        private void mWnd_HotKeyPressed(int KeyCode, int Param)
        {
            // With no subscriber, presses are neither forwarded nor counted.
            if(OurEventhandler!= null)
            {
                // Our own event handler
                OurEventhandler(KeyCode, Param);
                ButtonCount++;
                // After the reminder, AlreadyDisplayedTrial is cleared so that a later register
                // call shows the trial form again.
                if(ButtonCount > 10)
                {
                    MessageBox.Show("TRIAL: Purchase at www.dorvero.com","PocketPC Button SDK");
                    AlreadyDisplayedTrial = false;
                    ButtonCount = 0;
                }
            }
        }

    }

    /// <summary>
    /// Flags for RegisterHotKey's modifier argument, combined with |. Modkeyup asks for the message
    /// on key release.
    /// </summary>
    internal enum KeyModifiers
    {
        None = 0,
        Alt = 0x01,
        Control = 0x02,
        Shift = 0x04,
        Windows = 0x08,
        Modkeyup = 0x1000
    }
}
