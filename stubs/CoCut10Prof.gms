Placeholder for the CoCut Professional macro for CorelDRAW (version 10); stands in for the maker's file.
