using System;
namespace Pelvera.Application
{
	/// <summary>
	/// Summary description for Text.
	/// </summary>
	public  class Text
	{

		/// <summary>Formats the specified <c>System.String</c> value with its value quoted.</summary>
		/// <param name="value">The value to quote.</param>    
		/// <returns>The quoted value.</returns>
		public static string Quotes(string value)
		{
			// Each single quote is doubled so the value stays inside one quoted literal, e.g.
			// O'Brien becomes 'O''Brien'. A null string yields the empty literal ''.
			string escaped = (null == value)? "": value.Replace("'", "''"); 
			return string.Format("'{0}'", escaped);

		}
		/// <summary>Formats the specified <c>System.Object</c> value with its value quoted.</summary>
		/// <param name="value">The <c>System.Object</c> value to quote.</param>    
		/// <returns>The quoted value.</returns>
		public static string Quotes(object value)
		{
			// A null object yields '' without calling ToString; any other object is quoted through
			// its ToString text.
			return (null != value)? Quotes(value.ToString()): "''";
		}
		/// <summary>Formats the specified <c>System.String</c> value with its value double quoted.</summary>
		/// <param name="value">The <c>System.String</c> value to double quote.</param>    
		/// <returns>The double quoted value.</returns>
		public static string DoubleQuotes(string value)
		{
			// Each double quote is doubled, e.g. say "hi" becomes "say ""hi""". A null string
			// yields "".
			string escaped = (null == value)? "": value.Replace("\"", "\"\""); 
			return string.Format("\"{0}\"", escaped);
		}
		/// <summary>Formats the specified <c>System.Object</c> value with its value double quoted.</summary>
		/// <param name="value">The <c>System.Object</c> value to double quote.</param>    
		/// <returns>The double quoted value.</returns>
		public static string DoubleQuotes(object value)
		{
			// A null object yields "" without calling ToString.
			return (null != value)? DoubleQuotes(value.ToString()):"\"\"";
		}
	}
}
