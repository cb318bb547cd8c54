/*
 * Exposes the component lookup through webUI by delegating to refObjects.
 */
using System.Web;

public class webUI
{
    public webUI()
    {

    }

    public static object getComponentRef(string compName)
    {
        return refObjects.getComponentRef(compName);
    }

}
