namespace MCEGoldUpdateManager
{
    /// <summary>
    /// The app modes of the update manager. Live is belmemex.util.AppMode.live (0); DownloadOnly marks an
    /// install that only downloads (it is updated as Live) and has a number no licence app mode uses.
    /// </summary>
    public enum EnumAppModes
    {
        Live = 0,
        DownloadOnly = 9
    }
}
