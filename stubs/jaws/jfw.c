/* Stand-in do leitor de tela JAWS: um processo que fica em execução até ser morto.
   Instalado como jfw.exe por jaws.sh. */
#include <unistd.h>

int main(void)
{
    for (;;)
        pause();
}
