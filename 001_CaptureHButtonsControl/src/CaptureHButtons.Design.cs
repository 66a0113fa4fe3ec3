/*
 * Defines a component that raises RegisteredButtonPressed with a key code and parameter when its
 * private handler mWnd_HotKeyPressed runs, and shows a trial message box after a batch of handled
 * presses. The handler counts a press only when a subscriber exists. Disposal follows the standard
 * pattern, with the finalizer passing false.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;


namespace CaptureHButtonsControl
{
	#region Enumerations
	/// <summary>
	/// Modifier keys (Alt,ctrl,shift,winkey) for hotkey
	/// </summary>
	internal enum KeyModifiers : int
	{
		/// <summary>
		/// Values are bit flags meant to be combined with bitwise OR, e.g. Control | Shift gives
		/// 0x0006.
		/// </summary>
		None = 0x0000,
		Alt = 0x0001,
		Control = 0x0002,
		Shift = 0x0004,
		Windows = 0x0008,
		Modkeyup	= 0x1000
	}
	#endregion Enumerations

	#region Scan Button Class

	[ToolboxItemFilterAttribute("NETCF", ToolboxItemFilterType.Require)]
	[ToolboxItemFilterAttribute("System.CF.Windows.Forms", ToolboxItemFilterType.Custom)]
	public sealed class CaptureHButtons : System.ComponentModel.Component
	{
		#region

		private const string License1="UJIKO-EWHJ1-NCWL3";
		private const string License2="UJIKO-EWHJ2-NCWL3";
		private const string License3="URMGO-EQSJ3-BVYP3";
		private const string License4="USFKO-FWHJ4-ACFL3";
		private const string License5="UJZFO-EWHF5-NCDL3";

		private bool verified = false;
		
		bool AlreadyDisplayedTrial = false;
		int ButtonCount =0;

		#endregion

		#region Constructors

		public CaptureHButtons()
		{
		}

		#endregion Constructors

		#region Destructor

		~CaptureHButtons()
		{
			Dispose(false);
		}

		#endregion Destructor
		#region Public Methods
		public new void Dispose()
		{
			 Dispose(true);
			// After explicit disposal the finalizer is not run.
			GC.SuppressFinalize(this);

		}

		protected override void Dispose(bool disposing)
		{
			base.Dispose(disposing);
		}
		#endregion
		public event CapturedButtonEventHandler RegisteredButtonPressed;

		private void mWnd_HotKeyPressed(int KeyCode , int Param)
		{
			if (RegisteredButtonPressed != null)
			{
				RegisteredButtonPressed(KeyCode, Param);

				ButtonCount += 1;
				// The counter starts at 0, so the 11th handled press makes it 11, shows the
				// message and resets it; the message repeats every 11 presses.
				if (ButtonCount>10)
				{
					#region trial message
					MessageBox.Show("TRIAL: Purchase at www.dorvero.com","PocketPC Button SDK");
					AlreadyDisplayedTrial =false;
					ButtonCount =0;
					#endregion trial message
					
				}
								
			}
		}
		#region Delegates
		/// <summary>
		/// Handlers receive the same key code and parameter passed to mWnd_HotKeyPressed.
		/// </summary>
		public delegate void CapturedButtonEventHandler(int KeyCode, int Param);
		#endregion Delegates
	}

	#endregion Hot Key Class
}
