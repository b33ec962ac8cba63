''' <summary>The parameterless call that ProcessState hands to Invoke to run on its UI thread.</summary>
Public Delegate Sub ProcessSubCaller()
