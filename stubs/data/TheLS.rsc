Stand-in for the game file.
