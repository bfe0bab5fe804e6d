/*
 * Tests the Pelvera administration helpers (virtual server lookup and counts, library kinds, web
 * validity) against a sample farm directory. Each test instance finds that directory by walking up
 * from the test assembly, copies it to a fresh temp folder and points XPLICA_SHAREPOINT_FARM at
 * the copy. Tests can then rewrite files there freely, and Dispose restores the variable and
 * deletes the copy.
 */
using System;
using System.IO;
using Microsoft.SharePoint;
using Microsoft.SharePoint.Administration;
using Pelvera.SharePoint.Administration;
using Xunit;

// Part 005's SharePoint helpers on a copy of the stand-in's sample farm (stubs/SharePoint/SampleFarm).
public class SharePointTests : IDisposable
{
	/// <summary>
	/// The ready server is the one served from folder 47101; the unextended one gets folder 47102's
	/// state file rewritten below.
	/// </summary>
	static readonly Guid ReadyServer = new Guid("6f1d2a30-0000-4000-8000-000000047101");
	static readonly Guid UnextendedServer = new Guid("6f1d2a30-0000-4000-8000-000000047102");

	/// <summary>
	/// The "N" format gives 32 hex digits with no hyphens, so every instance gets its own folder.
	/// </summary>
	readonly string farm = Path.Combine(Path.GetTempPath(), "SharePointTests" + Guid.NewGuid().ToString("N"));
	/// <summary>
	/// Kept so Dispose can restore the earlier value, including null when the variable was unset.
	/// </summary>
	readonly string previousFarm = Environment.GetEnvironmentVariable("XPLICA_SHAREPOINT_FARM");

	public SharePointTests()
	{
		// CodeBase, not Location: the runner may run a shadow copy of the assembly.
		string dir = Path.GetDirectoryName(new Uri(typeof(SharePointTests).Assembly.CodeBase).LocalPath);
		// Climbs one level per pass. With no matching ancestor, dir becomes null and Path.Combine
		// throws.
		while (!Directory.Exists(Path.Combine(dir, "stubs", "SharePoint", "SampleFarm")))
		{
			dir = Path.GetDirectoryName(dir);
		}
		Copy(Path.Combine(dir, "stubs", "SharePoint", "SampleFarm"), farm);
		Environment.SetEnvironmentVariable("XPLICA_SHAREPOINT_FARM", farm);
	}

	public void Dispose()
	{
		Environment.SetEnvironmentVariable("XPLICA_SHAREPOINT_FARM", previousFarm);
		Directory.Delete(farm, true);
	}

	/// <summary>
	/// Copies files first, then recurses into each subdirectory. The target is new, so File.Copy
	/// never meets an existing file.
	/// </summary>
	static void Copy(string from, string to)
	{
		Directory.CreateDirectory(to);
		foreach (string file in Directory.GetFiles(from)) File.Copy(file, Path.Combine(to, Path.GetFileName(file)));
		foreach (string dir in Directory.GetDirectories(from)) Copy(dir, Path.Combine(to, Path.GetFileName(dir)));
	}

	static SPWeb OpenWeb(string url)
	{
		return new SPSite(url).OpenWeb();
	}

	[Fact]
	public void GetVirtualServerFindsTheServerWithThatId()
	{
		SPVirtualServer server = VirtualServer.GetVirtualServer(ReadyServer);

		Assert.Equal(ReadyServer, server.VirtualServerId);
		Assert.Equal("http://localhost:47101/", server.Url.ToString());
		// A random id matches no server, so the lookup yields null.
		Assert.Null(VirtualServer.GetVirtualServer(Guid.NewGuid()));
	}

	[Fact]
	public void GetAvailableVirtualServerCountCountsWebSitesAndReadyServers()
	{
		int webSites, readyServers;

		Assert.True(VirtualServer.GetAvailableVirtualServerCount(out webSites, out readyServers));
		Assert.Equal(2, webSites);
		Assert.Equal(1, readyServers);

		// Extending the second server makes it count as ready too.
		File.WriteAllText(Path.Combine(farm, "47102", "_vs.txt"), "id=" + UnextendedServer + "\nstate=Ready\n");
		// The earlier count of one ready server shows folder 47102 started out not ready.
		Assert.True(VirtualServer.GetAvailableVirtualServerCount(out webSites, out readyServers));
		Assert.Equal(2, readyServers);
	}

	[Theory]
	[InlineData("Shared Documents", true, false)]
	[InlineData("Pictures", false, true)]
	[InlineData("wpcatalog", false, false)]
	[InlineData("Tasks", false, false)]
	public void LibraryKindsAreTold(string listFolder, bool document, bool picture)
	{
		SPWeb web = OpenWeb("http://localhost:47101/" + listFolder);
		SPList list = web.Lists.GetList(web.GetFolder(listFolder).ContainingDocumentLibrary, false);

		Assert.Equal(document, Library.IsDocumentLibrary(list));
		Assert.Equal(picture, Library.IsPictureLibrary(list));
	}

	[Fact]
	public void IsValidWebRejectsAWebWithoutConfiguration()
	{
		Assert.True(Web.IsValidWeb(OpenWeb("http://localhost:47101/projects/specs/design.txt")));
		Assert.False(Web.IsValidWeb(null));

		// Rewriting the config with configuration=-1 is what turns the same web invalid.
		File.WriteAllText(Path.Combine(farm, "47101", "Projects", "_web.txt"), "title=Projects\ntemplate=STS\nconfiguration=-1\n");
		Assert.False(Web.IsValidWeb(OpenWeb("http://localhost:47101/Projects")));
	}
}
