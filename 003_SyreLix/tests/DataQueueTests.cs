/*
 * Exercises DataQueue, a char queue with a capacity fixed at construction. The tests cover adding,
 * peeking and taking chars, data that wraps past the end of storage, and the exceptions thrown for
 * too much or too little data. The assembly attribute turns off parallel runs for every test class
 * here.
 */
using System;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace SyreLix.Tests
{
    public class DataQueueTests
    {
        [Fact]
        public void AddPeekGetClear()
        {
            var queue = new DataQueue(8);
            queue.Add("abc");
            // size goes in as the most chars to return and comes back as the count returned: 8
            // goes in and 3 comes out for "abc".
            var size = 8;
            Assert.Equal("abc", new string(queue.Peek(ref size), 0, size));
            Assert.Equal(3, queue.Length);
            Assert.Equal('a', queue.Get());
            size = 8;
            Assert.Equal("bc", new string(queue.Get(ref size), 0, size));
            queue.Add('x');
            queue.Clear();
            Assert.True(queue.IsEmpty);
        }

        [Fact]
        public void WrapsAroundTheEnd()
        {
            var queue = new DataQueue(4);
            // Two Gets followed by three Adds leave four chars in a capacity of four, so the data
            // has to cross the end of the storage.
            queue.Add("abc");
            queue.Get();
            queue.Get();
            queue.Add("def");
            Assert.True(queue.IsFull);
            var size = 4;
            Assert.Equal("cdef", new string(queue.Peek(ref size)));
            size = 4;
            Assert.Equal("cdef", new string(queue.Get(ref size)));
        }

        [Fact]
        public void OverflowAndUnderflowThrow()
        {
            var queue = new DataQueue(2);
            Assert.Throws<Exception>(() => queue.Get());
            queue.Add('a');
            // A string that does not fit throws and adds none of its chars, so Length stays 1.
            Assert.Throws<Exception>(() => queue.Add("bc"));
            Assert.Equal(1, queue.Length);
            queue.Add('b');
            Assert.Throws<Exception>(() => queue.Add('c'));
        }
    }
}
