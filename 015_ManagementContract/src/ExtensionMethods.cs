using System;
using System.Threading.Tasks;

/// <summary>
/// Contains ExtensionMethods
/// </summary>
public static class ExtensionMethods
{

    /// <summary>
    /// syncronously wait for task to complete
    /// </summary>
    /// <typeparam name="T">the type of the task result</typeparam>
    /// <param name="task">the task to run</param>
    /// <param name="seconds">the length of time to wait for task</param>
    /// <param name="throwError">true to throw a <see cref="System.TimeoutException"/> after seconds expires, false to not throw an exception.  false is useful for ignoring long wait times on startup initialization </param>
    public static T Wait<T>(this Func<T> task, int seconds = 60, bool throwError = true)
    {
        // Stays default(T) when the wait times out and throwError is false, so callers cannot tell
        // a timeout from a real default result.
        T retVal = default(T);
        Task<T> taskObject = Task.Factory.StartNew(task);
        // Runs the delegate on a pool thread. On timeout the task is not cancelled and keeps
        // running in the background.
        if (!taskObject.Wait(TimeSpan.FromSeconds(seconds)))
        {
            if (throwError)
                throw new TimeoutException($"Task timed out after {seconds} seconds");
        }
        else
        {
            // Reached only after completion. A faulted task throws an AggregateException here or
            // from Wait above.
            retVal = taskObject.Result;
        }
        return retVal;
    }

    /// <summary>
    /// syncronously wait for task to complete
    /// </summary>
    /// <param name="task">the task to run</param>
    /// <param name="seconds">the length of time to wait for task</param>
    /// <param name="throwError">true to throw a <see cref="System.TimeoutException"/> after seconds expires, false to not throw an exception.  false is useful for ignoring long wait times on startup initialization </param>
    public static void Wait(this Action task, int seconds = 60, bool throwError = true)
    {
        // Same bounded wait as the generic overload. If throwError is false, a timeout returns
        // silently while the task keeps running.
        Task taskObject = Task.Factory.StartNew(task);
        if (!taskObject.Wait(TimeSpan.FromSeconds(seconds)) && throwError)
            throw new TimeoutException($"Task timed out after {seconds} seconds");
    }
}
