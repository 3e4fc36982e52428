/*
 * Holds application-wide settings in static fields, so every part of the program reads one shared
 * copy without an instance; the edition name is one of the AppEdition strings.
 */
using System;
using Telsano.Comm;
using Telsano.ExEncoding;

namespace CommChk
{
	/// <summary>
	/// Values of application.
	/// </summary>
	public class AppValue
	{
		public static string EditionName = AppEdition.ProfessionalEdition;
		public static Guid UpdateCheckId = new Guid("{00000000-0000-0000-0000-000000000000}");
		public static string LicenseKey = "LICENSE_KEY_PLACEHOLDER";

		/// <summary>
		/// Empty, because every member is static and an instance holds no state.
		/// </summary>
		public AppValue()
		{
		}
	}

	/// <summary>
	/// Application Edition.
	/// </summary>
	public struct AppEdition
	{
		public const string LightEdition = "Light Edition";
		public const string StandardEdition = "Standard Edition";
		public const string ProfessionalEdition = "Professional Edition";
	}
}
