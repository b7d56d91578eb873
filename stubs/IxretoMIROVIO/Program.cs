// Stand-in for the main accounting program that Delete's Start Company buttons run; it is not part
// of this project. It only reports the arguments it was started with.
class Program
{
	static void Main(string[] args)
	{
		System.Console.WriteLine("IxretoMIROVIO started with: " + string.Join(" ", args));
	}
}
