/*
 * Receives hot-key messages on a hidden message window and passes each one to subscribers only
 * when its id is in registered_buttons. Callers fill that public list when they register keys. The
 * list must stay sorted ascending, because BinarySearch returns meaningless positions on unsorted
 * data.
 */
using System;
using Microsoft.WindowsCE.Forms;

namespace CaptureHButtonsControl
{

	
	/// <summary>
	/// Summary description for HButtonsMessageWindow.
	/// </summary>
	public class HButtonsMessageWindow : MessageWindow
	{
		public const int WM_HOTKEY = 0x0312;
		public const int WM_KEYUP = 0x0101;
		
		// Callback time handling
		public delegate void HotKeyPressedEventHandler(int KeyCode, int Param);
		private HotKeyPressedEventHandler OurEventHandler;

        public System.Collections.ArrayList registered_buttons = new System.Collections.ArrayList(5);
        public System.Collections.ArrayList  associated_buttons = new System.Collections.ArrayList(5);
	
        public HButtonsMessageWindow()
		{
		}
		
		// Example of a callback based on an eventhandler
		protected override void WndProc(ref Microsoft.WindowsCE.Forms.Message msg)
		{
			
			// Need to detect key pressed ID in WParam register
			if(msg.Msg == WM_HOTKEY)
			{
				if(OurEventHandler !=null)
				{
                    // WParam carries the hot-key id. A press whose id was never added, or was
                    // later removed, is dropped.
                    if( registered_buttons.BinarySearch(0,registered_buttons.Count,msg.WParam.ToInt32(),null) >=0)
					{
                        OurEventHandler(msg.WParam.ToInt32(),msg.LParam.ToInt32());
					}
				}
			}

			// Every message, whether handled or not, still reaches the base window procedure.
			base.WndProc(ref msg); 
		}

		// Add Delegate
        public event HotKeyPressedEventHandler HotKeyPressed
		{
			// Synchronized locks the instance, so concurrent add and remove calls cannot lose a
			// change to the delegate.
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			add
			{
				OurEventHandler+= value;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			remove
			{
				OurEventHandler-= value;
			}
		}

		
	}
}
