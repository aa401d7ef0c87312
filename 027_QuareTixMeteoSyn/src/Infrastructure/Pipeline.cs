/*
 * Runs registered operations in registration order, passing each step's returned object to the
 * next. Register returns the pipeline so calls can chain. A step reporting Error stops the run
 * with an exception naming its type, so later steps never run.
 */
using System;
using System.Collections.Generic;

namespace QuareTix.MeteoSyn.Infrastructure
{
    public class Pipeline<T>
    {
        private readonly List<IOperation<T>> operations;
        
        public Pipeline()
        {
            operations = new List<IOperation<T>>();
        }

        public Pipeline<T> Register(IOperation<T> operation)
        {
            operations.Add(operation);

            return this;
        }

        public T Execute(T current)
        {
            foreach (var operation in operations)
            {
                current = operation.Execute(current);
                if (operation.Error)
                {
                    throw new Exception("Error occured in Pipeline during step " + operation.GetType());
                }
            }

            return current;
        }
    }
}
