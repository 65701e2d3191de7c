namespace PublishingAssistant
{
    /// <summary>
    /// during the step of upgrading from PA4, the artwork needs to be copied to an array,
    /// but this could take a long time so the user is first asked about it.
    /// </summary>
    public enum PA40UpgradeToLibrariesTypes
    {
        /// <summary>marker value</summary>
        DoNotKnow = 0,
        /// <summary>user doesn't want to upgrade</summary>
        DoNotUpgrade = 1,
        /// <summary>user is upgrading, don't ask, just do it</summary>
        AlwaysUpgrade = 2
    }
}
