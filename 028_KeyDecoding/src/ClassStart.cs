namespace KeyDecoding
{
    /// <summary>The library's start class: the installer creates it before it decodes a key; the decoders are static.</summary>
    public class ClassStart
    {
        public ClassStart()
        {
        }
    }
}
