/*
 * Saves an installer configuration with SetupConfiguration and loads it back. The constructor
 * writes a sample Config.xml into a new temporary folder and puts that folder into the XML as the
 * applications' root folder. The test loads the file, checks its title, saves it to the "saved"
 * subfolder, reloads the saved copy and checks which values survive. Dispose deletes the whole
 * folder afterwards.
 */
using System;
using System.IO;
using AltaVik.SetupFramework.Installer;
using AltaVik.SetupFramework.Installer.SetupConfig;
using Xunit;

namespace WelleRio.Tests.CSharp
{
	public class SetupConfigurationTests : IDisposable
	{
		/// <summary>
		/// The GUID gives each test instance its own folder, so separate runs do not share files.
		/// </summary>
		private readonly string _dir = Path.Combine(Path.GetTempPath(), "welleRio-setupconfig-" + Guid.NewGuid().ToString("N"));

		/// <summary>
		/// The text goes through string.Format, so "{0}" becomes the root folder and the XML must
		/// contain no other braces, or Format throws. The &amp;amp; and &amp;quot; entities put an
		/// ampersand and a quote into the passwords.
		/// </summary>
		private const string ConfigXml =
@"<?xml version=""1.0"" encoding=""utf-8""?>
<Configuration>
  <Title>Sample Installer</Title>
  <Install><UID></UID><Version><Major>2</Major><Minor>5</Minor></Version></Install>
  <Applications rootfolder=""{0}"" rootsite=""IIS://localhost/W3SVC/1"" smtpport=""25"" smtppassword=""p&amp;q&quot;r"">
    <Application name=""SampleWeb"" type=""web"" action=""START_INSTALL"" virtualdir=""sample"" group=""core"">
      <Files>
        <File name=""default.aspx"" location="""" type=""page"" action=""Default""/>
        <File name=""Sample.dll"" location=""bin"" type=""assembly"" action=""gac""/>
      </Files>
    </Application>
    <Application name=""SampleSvc"" type=""win"" action=""START_NONE"">
      <Files><File name=""SampleSvc.exe"" location="""" type=""exe"" action=""service""/></Files>
    </Application>
    <Application name=""OldApp"" type=""win"" action=""START_REMOVE"">
      <Files><File name=""Old.exe"" location="""" type=""exe"" action=""Default""/></Files>
    </Application>
  </Applications>
  <DataBase name=""SampleDb"" server=""localhost\WELLERIO"" user=""sa"" password=""Welle&amp;Rio#1"" ntauth=""false"" version=""3"" tool=""osql.exe"">
    <DBVersions>
      <DBVersion number=""1""><Scripts><Script name=""CreateDataBase.sql""/><Script name=""v1_schema.sql"" DontThrowOnError=""true""/></Scripts></DBVersion>
      <DBVersion number=""3""><Scripts><Script name=""v3.sql""/></Scripts></DBVersion>
    </DBVersions>
  </DataBase>
</Configuration>";

		public SetupConfigurationTests()
		{
			Directory.CreateDirectory(Path.Combine(_dir, "saved"));
			// The "saved" subfolder must already exist here, because the test's Save call writes
			// into it.
			File.WriteAllText(Path.Combine(_dir, "Config.xml"), string.Format(ConfigXml, _dir));
		}

		public void Dispose()
		{
			Directory.Delete(_dir, true);
		}

		[Fact]
		public void LoadsApplicationsFilesAndVersionsAndSavesThemBack()
		{
			// The title is checked on the original file because, as the last assertion shows, the
			// saved copy loses it.
			SetupConfiguration loaded = SetupConfiguration.LoadFromLog(Path.Combine(_dir, "Config.xml"));
			Assert.Equal("Sample Installer", loaded.SetupTitle);
			loaded.Save(Path.Combine(_dir, "saved"));

			SetupConfiguration config = SetupConfiguration.LoadFromLog(Path.Combine(_dir, "saved", "Config.xml"));

			// Major 2 and Minor 5 give Version(2, 5). For the step count, SampleWeb's two files
			// make the 2, while SampleSvc (START_NONE) and OldApp (START_REMOVE) add nothing.
			Assert.Equal(new Version(2, 5), config.Version);
			// Only files of applications that are neither skipped nor removed count as steps.
			Assert.Equal(2, config.InstallSteps);

			ApplicationElement web = config._applications.GetApplication("SampleWeb");
			Assert.Equal(StartType.START_INSTALL, web.ApplicationAction);
			Assert.Equal(StartType.START_REMOVE, config._applications.GetApplication("OldApp").ApplicationAction);
			Assert.Equal(2, web.Files.Count);
			FileElement dll = null;
			foreach (FileElement file in web.Files)
				if (file.Name == "Sample.dll")
					dll = file;
			Assert.NotNull(dll);
			Assert.Equal("gac", dll.Action);
			Assert.Equal("assembly", dll.Type);
			// The expected full path is the root folder written into the XML, then "web", the
			// application name and the file's location "bin". The relative path is the same
			// without the root folder.
			Assert.Equal(Path.Combine(Path.Combine(Path.Combine(Path.Combine(_dir, "web"), "SampleWeb"), "bin"), "Sample.dll"), dll.FullLocation);
			Assert.Equal(Path.Combine(Path.Combine(Path.Combine("web", "SampleWeb"), "bin"), "Sample.dll"), dll.RelativeLocation);

			// A quote or ampersand in a password survives the save.
			Assert.Equal("p&q\"r", config._applications.SmtpPassword);
			Assert.Equal("Welle&Rio#1", config._database.Password);
			Assert.Equal("SampleDb", config._database.Name);
			// The database version comes from the version attribute. The two DBVersion elements
			// hold 2 and 1 scripts, which gives the total of 3 checked below.
			Assert.Equal(3, config._database.Version);
			Assert.Equal(2, config._database.Versions.Count);
			int scripts = 0;
			foreach (DBVersionElement version in config._database.Versions)
				scripts += version.Scripts.Count;
			Assert.Equal(3, scripts);
			// Save writes no Title, so the reloaded setup has the default one.
			Assert.Equal("AltaVik. Installer", config.SetupTitle);
		}
	}
}
