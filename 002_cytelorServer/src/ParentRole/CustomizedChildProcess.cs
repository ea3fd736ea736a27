/*
 * Subclass of ChildProcess that adds no members and keeps all inherited behaviour unchanged.
 */
using ChildProcesses;

namespace cytelor.Server.ParentRole
{
    public class CustomizedChildProcess : ChildProcess
    {
    }
}
