using System;
using Microsoft.SharePoint;

namespace Pelvera.SharePoint.Administration
{
	/// <summary>
	/// This class defines methods which are used to get the details of a SPWeb.
	/// </summary>
	public class Web
	{
		
		#region public interfaces

		/// <summary>
		/// This interface is used to determine whether the taken web is valid or not.
		/// </summary>
		/// <param name="web">An SPWeb object</param>
		/// <returns>TRUE/FALSE suggesting valid state of SPWeb.</returns>
		public static bool IsValidWeb(SPWeb web)
		{
			if (null!=web)
			{
				// The trimmed value is discarded; the call serves only to touch WebTemplate, which
				// throws if it is null.
				web.WebTemplate.Trim();
				// A configuration of -1 marks the web as invalid; any other value counts as valid.
				return -1!=web.Configuration;
			}
			else
			{
				return false;
			}
		}
		#endregion public interfaces

	}
}
