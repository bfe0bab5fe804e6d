using System;
using Microsoft.SharePoint;
using Microsoft.SharePoint.Portal.SiteData;

namespace Pelvera.SharePoint.Administration
{
	/// <summary>
	/// This class defines methods, which are used to get the details of a SPWeb.
	/// </summary>
	public class Library
	{
		/// <summary>
		/// Template number of the workspace pages library.
		/// </summary>
		private const int HomePageLibraryTemplate = 212;

		#region public interfaces

		/// <summary>
		/// This interace is used to determine whether a list is document library or not.
		/// </summary>
		/// <param name="list">A list object</param>
		/// <returns>TRUE/FALSE suggesting the identification of list</returns>
		public static bool IsDocumentLibrary(SPList list)
		{
			//This statements determines whether the list is not null.
			if (null!=list)
			{
				//This statements determines whether the list is a catalog or a workspace pages library.
				if (list.BaseTemplate ==SPListTemplateType.ListTemplateCatalog
					|| list.BaseTemplate ==SPListTemplateType.WebPartCatalog
					|| list.BaseTemplate ==SPListTemplateType.WebTemplateCatalog
					|| (int)list.BaseTemplate ==HomePageLibraryTemplate
					)
				{
					// Catalogs and template 212 are excluded first, even if their type is a
					// document library.
					return false;
				}
				//This statements determines whether the type of SharePoint list is document items library.
				else if
					(	
					list.BaseTemplate ==SPListTemplateType.DocumentLibrary	
					|| typeof(SPDocumentLibrary).Equals(list.GetType())
					)
				{
					// Matches either the base template or the exact SPDocumentLibrary runtime
					// type; subclasses fail the type test.
					return true;
				}
				else
				{
					return false;
				}
			}
			else
			{
				return false;
			}
		}

		/// <summary>
		/// This interface is used to determine whether a list is picture library or not.
		/// </summary>
		/// <param name="list">An SPList object.</param>
		/// <returns>Picture library state</returns>
		public static bool IsPictureLibrary(SPList list)
		{
			if (null!=list)
			{
				if (	(list.BaseTemplate==SPListTemplateType.PictureLibrary)
					|| typeof(SPPictureLibrary).Equals(list.GetType()))
					
				{
					// Matches the picture template or exactly the SPPictureLibrary type, not a
					// subclass.
					return true;
				}
				else
				{
					return false;
				}
			}
			else
			{
				return false;
			}
		}
		#endregion public interfaces
	}
}
