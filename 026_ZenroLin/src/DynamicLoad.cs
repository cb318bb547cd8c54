/*
 * Calls members of components fetched by name from a ReferenceObjects registry without
 * compile-time types: each method looks up the component, finds a public method or property by
 * name with reflection and invokes it. Only GetFormThroughReflection catches errors, reporting
 * them through Debug.DisplayError and returning null. The others pass a missing member or an
 * exception thrown by the target, which arrives wrapped in TargetInvocationException, to the
 * caller.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using ZenroLin.Simplified;
using ZenroLin.Emax;
using ZenroLin.belmemex.emax;
using belmemex.util;

public static class DynamicLoad
{
    public static IFormStackable GetFormThroughReflection(EmaxDisplayInterfaces interfaceName, ActiveTestData atd, ref ReferenceObjects references)
    {
        try
        {
            var component = references.GetComponentRef("2");

            Type componentType = component.GetType();

            MethodInfo methodInfo = componentType.GetMethod("DebugDisplayInterface");

            // The target receives the test data inside a dictionary, under the key "atd".
            Dictionary<string, object> args = new Dictionary<string, object> { { "atd", atd } };

            IFormStackable window = (IFormStackable)methodInfo.Invoke(component, new object[] { interfaceName, args});
            return window;
        }
        catch (Exception ex)
        {
            Debug.DisplayError(ex, "");
            return null;
        }
    }

    /// <summary>
    /// args is one element of the invoke array, so the target's second parameter receives the whole
    /// array rather than its items spread out.
    /// </summary>
    public static object RunMethodInterface(string componentName, string interfaceName, object[] args, ref ReferenceObjects references)
    {
     
        var component = references.GetComponentRef(componentName);

        Type componentType = component.GetType();

        MethodInfo methodInfo = componentType.GetMethod("methodInterface");

        return methodInfo.Invoke(component, new object[] { interfaceName, args });
    }
    
    public static object RunMethodInterface(string componentName, string interfaceName, object arg, ref ReferenceObjects references)
    {
     
        var component = references.GetComponentRef(componentName);

        Type componentType = component.GetType();

        MethodInfo methodInfo = componentType.GetMethod("methodInterface");

        return methodInfo.Invoke(component, new object[] { interfaceName, arg });

    }

    public static object RunMethod(string componentName, string methodName, ReferenceObjects references)
    {
     
        var component = references.GetComponentRef(componentName);

        Type componentType = component.GetType();

        // A lookup by name alone throws AmbiguousMatchException if the type has more than one
        // public overload of that name.
        MethodInfo methodInfo = componentType.GetMethod(methodName);

        // A null argument list suits only a parameterless method; any other method throws
        // TargetParameterCountException.
        return methodInfo.Invoke(component, null);
    }

    public static object GetProperty(string componentName, string propertyName, ReferenceObjects references)
    {
     
        var component = references.GetComponentRef(componentName);

        Type componentType = component.GetType();

        PropertyInfo methodInfo = componentType.GetProperty(propertyName);

        // If no such public property exists, GetProperty returns null and this line throws
        // NullReferenceException.
        return methodInfo.GetValue(component, null);
    }

    public static object RunMethod(string componentName, string methodName, object[] parameters, ReferenceObjects references)
    {
     
        var component = references.GetComponentRef(componentName);

        Type componentType = component.GetType();

        MethodInfo methodInfo = componentType.GetMethod(methodName);

        return methodInfo.Invoke(component, parameters);
    }
}
