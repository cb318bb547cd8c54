/*
 * Handler signature taking a sender and a MessageCotrollerEventArgs.
 */
using ZenroLin;

namespace ZenroLin.Events
{
    public delegate void MessageCotrollerEventHandler(object sender, MessageCotrollerEventArgs e);
}
