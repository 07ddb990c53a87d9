# The profile API stand-in is preloaded, so Mono finds its functions for kernel32.dll.
KERNEL32 = stubs/libkernel32.so
PRELOAD = LD_PRELOAD=$(CURDIR)/$(KERNEL32)

$(KERNEL32): stubs/kernel32.c
	gcc -shared -fPIC -O2 -o $@ $<

build: $(KERNEL32)
	dotnet build src

test: $(KERNEL32)
	$(PRELOAD) xvfb-run -a dotnet test tests

run: build
	AppData=$${AppData:-$$HOME/.config} $(PRELOAD) mono src/bin/Debug/net48/YFSearch.exe

.PHONY: build test run
