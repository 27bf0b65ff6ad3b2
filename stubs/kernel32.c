/*
 * Stand-in for kernel32.dll with the two console calls that batch mode makes. There is no parent
 * console to attach to here, and standard output already reaches the terminal.
 */
int AttachConsole(unsigned int process_id) { return 0; }

int FreeConsole(void) { return 1; }
