// Stand-in for the SharePoint server object model: users (the farm's users.txt plus the account
// this process runs under), regional settings and the server language.
using System;
using System.Globalization;
using Microsoft.SharePoint.Farm;

namespace Microsoft.SharePoint
{
    /// <summary>A user, known by the DOMAIN\user login.</summary>
    public class SPUser
    {
        internal SPUser(string loginName) { LoginName = loginName; }

        public string LoginName { get; private set; }

        /// <summary>The farm user with this stored login; throws when the farm has none.</summary>
        internal static SPUser Of(string storedLogin)
        {
            string login = Store.FindUser(storedLogin);
            if (login == null)
                throw new InvalidOperationException("The user '" + (storedLogin ?? "") + "' does not exist in the farm.");
            return new SPUser(login);
        }
    }

    /// <summary>The users of a web.</summary>
    public class SPUserCollection
    {
        internal SPUserCollection() { }

        /// <summary>The user with this login (any case); throws when there is none.</summary>
        public SPUser this[string loginName] { get { return SPUser.Of(loginName); } }
    }

    /// <summary>Regional settings of a web.</summary>
    public class SPRegionalSettings
    {
        private readonly string zone;

        internal SPRegionalSettings(string zone) { this.zone = zone; }

        public SPTimeZone TimeZone { get { return new SPTimeZone(zone); } }
    }

    /// <summary>
    /// The time zone of a web: "timezone=+01:00" in _web.txt (a fixed offset from UTC), or the
    /// zone of this machine when the web names none.
    /// </summary>
    public class SPTimeZone
    {
        private readonly string zone;

        internal SPTimeZone(string zone) { this.zone = zone; }

        public DateTime UTCToLocalTime(DateTime date)
        {
            DateTime utc = DateTime.SpecifyKind(date, DateTimeKind.Utc);
            TimeSpan offset;
            string z = (zone ?? "").Trim();
            if (z.Length > 0)
            {
                bool negative = z.StartsWith("-");
                if (TimeSpan.TryParse(z.TrimStart('+', '-'), CultureInfo.InvariantCulture, out offset))
                    return DateTime.SpecifyKind(utc + (negative ? offset.Negate() : offset), DateTimeKind.Unspecified);
            }
            return DateTime.SpecifyKind(TimeZoneInfo.ConvertTimeFromUtc(utc, TimeZoneInfo.Local), DateTimeKind.Unspecified);
        }
    }

    /// <summary>A language of the server.</summary>
    public class SPLanguage
    {
        internal SPLanguage(string displayName) { DisplayName = displayName; }

        public string DisplayName { get; private set; }
    }
}
