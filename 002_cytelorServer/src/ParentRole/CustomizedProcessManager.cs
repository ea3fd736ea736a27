/*
 * Parent-side process manager that gives the ChildProcesses base its concrete child-to-parent
 * handler, ExtendedChildToParentIpc, plus the extended interface types for calls in each direction
 * between parent and child.
 */
using cytelor.Server.ChildRole;
using ChildProcesses;
using System;

namespace cytelor.Server.ParentRole
{
    class CustomizedProcessManager : ChildProcessManager
    {
        protected override Type GetChildParentIpcType()
        {
            return typeof(ExtendedChildToParentIpc);
        }

        protected override Type GetIChildParentIpcType()
        {
            return typeof(IExtendedChildToParentIpc);
        }

        protected override Type GetIParentChildIpcType()
        {
            return typeof(IExtendedParentToChildIpc);
        }
    }
}
