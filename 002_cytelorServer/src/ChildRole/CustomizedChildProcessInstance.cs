/*
 * Child-side process instance that tells the ChildProcesses base which interfaces to use:
 * IExtendedChildToParentIpc for calls up to the parent, ExtendedParentToChildIpc for calls coming
 * down.
 */
using System;
using System.ServiceModel;
using ChildProcesses;

namespace cytelor.Server.ChildRole
{
    class CustomizedChildProcessInstance : ChildProcessInstance
    {
        protected override Type GetIChildParentIpcType()
        {
            return typeof(IExtendedChildToParentIpc);
        }

        protected override Type GetParentChildIpcType()
        {
            return typeof(cytelor.Server.ParentRole.ExtendedParentToChildIpc);
        }
    }
}
