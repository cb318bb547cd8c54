/*
 * Holds a product's settings (a name, a practice flag per module, a log flag, and the USB serial
 * number and read/write timeouts) as properties that a property page can show and edit. Setup
 * builds an MCI.PropertyPage for this instance with an XML file name and shows it. The Category,
 * ReadOnly, Description and DefaultProperty attributes decide how each item is grouped and
 * labelled there. Three unmanaged pointer fields are public and are not set anywhere in this
 * class.
 */
using System;
using System.ComponentModel;

namespace CalreLin
{
	[Serializable]
	[DefaultProperty("Practice")]
	public class MCEmaxProduct : IDisposable
	{
		private string _Name;
		private bool _Practice;
		private bool _LogMode;
		private bool _EMaxPractice;
		private bool _PowerPractice;
		private bool _McePractice;
		private bool _SwitchPractice;
		private bool _RtgPractice;
		/// <summary>
		/// Nothing in this class assigns, frees or null-checks these pointers, and Dispose leaves
		/// them alone.
		/// </summary>
		public unsafe CMciLog* _Log;
		public unsafe CMciUsb* _Usb;
		public unsafe CMciPrdMCEMax* _MCEMax;
		private string _SerialNumber;
		private uint _ReadTimeout;
		private uint _WriteTimeout;

		public bool Setup()
		{
			// Setup shows this instance, so edits made in the page
			// reach this object's fields.
			new MCI.PropertyPage(this, "MciMCEmaxProduct.xml").Show();
			// Always reports success; nothing from the page is checked first.
			return true;
		}

		[Category("Product")]
		public string Name
		{
			get { return _Name; }
			set { _Name = value; }
		}

		[Category("Product")]
		public bool Practice
		{
			get { return _Practice; }
			set { _Practice = value; }
		}

		[Category("Product")]
		public bool LogMode
		{
			get { return _LogMode; }
			set { _LogMode = value; }
		}

		[Category("Product Module")]
		public bool EMaxPractice
		{
			get { return _EMaxPractice; }
			set { _EMaxPractice = value; }
		}

		[Category("Product Module")]
		public bool PowerPractice
		{
			get { return _PowerPractice; }
			set { _PowerPractice = value; }
		}

		[Category("Product Module")]
		public bool McePractice
		{
			get { return _McePractice; }
			set { _McePractice = value; }
		}

		[Category("Product Module")]
		public bool SwitchPractice
		{
			get { return _SwitchPractice; }
			set { _SwitchPractice = value; }
		}

		[Category("Product Module")]
		public bool RtgPractice
		{
			get { return _RtgPractice; }
			set { _RtgPractice = value; }
		}

		/// <summary>
		/// Hands back the stored pointer as is, which is null (the field default) until outside
		/// code assigns _MCEMax.
		/// </summary>
		public unsafe CMciPrdMCEMax* MCEMax()
		{
			return _MCEMax;
		}

		/// <summary>
		/// ReadOnly only blocks editing in a property grid; the public setter still lets code
		/// change the value.
		/// </summary>
		[ReadOnly(true)]
		[Category("Emax USB")]
		public string SerialNumber
		{
			get { return _SerialNumber; }
			set { _SerialNumber = value; }
		}

		[Category("Emax USB")]
		[Description("(mSec)")]
		public uint ReadTimeout
		{
			get { return _ReadTimeout; }
			set { _ReadTimeout = value; }
		}

		[Description("(mSec)")]
		[Category("Emax USB")]
		public uint WriteTimeout
		{
			get { return _WriteTimeout; }
			set { _WriteTimeout = value; }
		}

		/// <summary>
		/// Has no body; a subclass that overrides it gets true from the public Dispose.
		/// </summary>
		protected virtual void Dispose(bool disposing)
		{
		}

		public void Dispose()
		{
			Dispose(true);
			// The class declares no finalizer, so this only matters for a subclass that adds one.
			GC.SuppressFinalize(this);
		}
	}
}
