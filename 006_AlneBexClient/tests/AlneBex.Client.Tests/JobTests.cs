using System;
using System.Collections.Concurrent;
using System.Threading;
using AlneBex.Jobs;
using Xunit;

namespace AlneBex.Client.Tests
{
    public class JobTests
    {
        [Fact]
        public void AJobRunsWhenItsConditionHoldsAndReEnqueuesUntilCanceled()
        {
            var events = new BlockingCollection<string>();
            var due = false;
            IJob job = new Job();
            job.SetName("test")
               .ExecuteOnCondition(() => due)
               .SetWork(() => { due = false; events.Add("work"); })
               .OnCompleted(task => events.Add("completed"))
               .OnCanceled(task => events.Add("canceled"))
               .OnAnyResult(task => { events.Add("any"); job.Enqueue(); })
               .Enqueue();

            Assert.False(events.TryTake(out _, 1500));
            due = true;
            Assert.Equal(new[] { "work", "completed", "any" }, Take(events, 3));
            job.Cancel();
            Assert.Equal(new[] { "canceled", "any" }, Take(events, 2));
            Assert.True(job.Canceled);
        }

        private static string[] Take(BlockingCollection<string> events, int count)
        {
            var taken = new string[count];
            for (var i = 0; i < count; i++)
            {
                Assert.True(events.TryTake(out taken[i], 5000));
            }
            return taken;
        }
    }
}
