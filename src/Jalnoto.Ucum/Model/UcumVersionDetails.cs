namespace Jalnoto.Ucum.Model
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// Identifies the UCUM definitions (http://unitsofmeasure.org/ucum.html) the service has loaded:
    /// version, revision and revision date as given by the root of the essence file.
    /// </summary>
    [Guid("5B0E4C2A-7D1F-4E8B-9A36-2C7F0D9E41A3")]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    public class UcumVersionDetails
    {
        #region Attributes

        string m_Version;
        string m_Revision;
        string m_RevisionDate;
        #endregion

        #region Constructors
        /// <summary>
        /// Creates the version details of a set of UCUM definitions.
        /// </summary>
        /// <param name="version">The UCUM version, e.g. 2.1</param>
        /// <param name="revision">The revision of the definitions</param>
        /// <param name="revisionDate">The date of the last revision</param>
        public UcumVersionDetails(string version, string revision, string revisionDate)
        {
            m_Version = version;
            m_Revision = revision;
            m_RevisionDate = revisionDate;
        }
        #endregion

        #region Getter/Setter
        /// <summary>
        /// Gets the UCUM version of the loaded definitions.
        /// </summary>
        public string Version {
            get { return m_Version; }
        }
        /// <summary>
        /// Gets the revision of the loaded definitions.
        /// </summary>
        public string Revision {
            get { return m_Revision; }
        }
        /// <summary>
        /// Gets the date of the last revision of the loaded definitions.
        /// </summary>
        public string RevisionDate {
            get { return m_RevisionDate; }
        }
        #endregion

        /// <summary>
        /// Returns the version details as one line of text.
        /// </summary>
        public override string ToString()
        {
            return string.Format(System.Globalization.CultureInfo.InvariantCulture, "UCUM {0} (revision {1}, {2})", m_Version, m_Revision, m_RevisionDate);
        }
    }
}
