using System.Management;
using Pelvera.Application.Logging;

namespace Pelvera.Application.Data
{
    /// <summary>
    /// Summary description for AdoProvider.
    /// </summary>
    public class AdoProvider
    {
        /// <summary>
        /// Has no state, so the constructor does nothing.
        /// </summary>
        public AdoProvider()
        {
        }
    }
}
